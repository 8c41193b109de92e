' Shows a modal dialog that lists the serial ports from 硬件信息.串口设备列表 in a combo box and returns the
' user's choice. The shared SelectPort and SelectPortIndex create the form, show it, and read
' selectedPort or selectedIndex after it closes. Button1 takes the port name from the chosen item
' and sets confirmed, so the form closes with OK. The other close paths give Cancel. An optional
' "无可用串口 " entry lets the user confirm without choosing a port.
Namespace ZENRILIN
Friend Class 串口选择
    Private Declare Auto Function PrivateExtractIcons Lib "user32" Alias "PrivateExtractIconsW" (ByVal p0 As String, ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer, ByRef p4 As Integer, ByRef p5 As Integer, ByVal p6 As Integer, ByVal p7 As Integer) As Integer
    Private Declare Auto Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean
    Private selectedPort As String = ""
    Private selectedIndex As Integer = -1
    Private confirmed As Boolean = False
    Public AllowEmptySelection As Boolean = True
    Public Sub New()
        '初始化
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Asks user32 for one icon of iconSize pixels at index iconId in fileName. It clones that icon
    ''' into a managed Icon and then destroys the native handle. Any exception returns Nothing.
    ''' </summary>
    Private Function ExtractIcon(ByVal iconId As Integer, ByVal fileName As String, ByVal iconSize As Integer) As Icon
        Try
            Dim hIcon As Integer = 0
            PrivateExtractIcons(fileName, 0, iconSize, iconSize, hIcon, iconId, 1, 0)
            Dim result As Icon = CType(Drawing.Icon.FromHandle(New IntPtr(hIcon)).Clone(), Icon)
            DestroyIcon(New IntPtr(hIcon))
            Return result
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Function GetSelectedPort() As String
        Return selectedPort
    End Function
    Public Function GetSelectedIndex() As Integer
        Return selectedIndex
    End Function
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        confirmed = False
        ' The index is stored before the null check, so GetSelectedIndex follows the combo box
        ' even when the click does nothing else.
        selectedIndex = ComboBox1.SelectedIndex
        If ComboBox1.SelectedItem Is Nothing Then Return
        Dim itemText As String = CStr(ComboBox1.SelectedItem)
        If itemText.ToString = "无可用串口 " Then
            selectedPort = "无可用串口 "
            confirmed = True
            DialogResult = DialogResult.OK
            Return
        End If
        ' Scans from index 3, past a three-letter prefix, up to the first non-digit. For
        ' "COM12:USB-未检测" it stops at ':' (i=5) and gives "COM12". If digits run to the end,
        ' selectedPort keeps its earlier value.
        For i As Integer = 3 To itemText.Length - 1
            If Not IsNumeric(itemText.Substring(i, 1)) Then
                selectedPort = itemText.Substring(0, i)
                Exit For
            End If
        Next
        confirmed = True
        DialogResult = DialogResult.OK
    End Sub
    Public Shared Function SelectPort() As String
        Dim text As String
        Try
            Using form As New 串口选择
                If (form.ShowDialog = DialogResult.OK) Then
                    ' The sentinel text is returned as it is. Cancel or an exception gives "".
                    text = form.selectedPort
                Else
                    text = ""
                End If
            End Using
        Catch ex As Exception
            text = ""
        End Try
        Return text
    End Function
    Public Shared Function SelectPortIndex() As Integer
        Dim result As Integer
        Try
            Using form As New 串口选择
                If (form.ShowDialog = DialogResult.OK) Then
                    ' The sentinel entry maps to -1, the same value as a cancel or an error.
                    result = If(CStr(form.ComboBox1.SelectedItem) <> "无可用串口 ", form.selectedIndex, -1)
                Else
                    result = -1
                End If
            End Using
        Catch ex As Exception
            result = -1
        End Try
        Return result
    End Function
    Private Sub 串口选择_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only Button1 sets confirmed, so closing from the title bar reports Cancel.
        If (Not confirmed) Then
            DialogResult = DialogResult.Cancel
        End If
    End Sub
    Private Sub 串口选择_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            DialogResult = DialogResult.Cancel
        End If
    End Sub
    Private Sub LoadPorts()
        ComboBox1.Items.Clear()
        For Each device As 硬件信息.串口设备 In 硬件信息.串口设备列表
            Try
                ComboBox1.Items.Add(device.串口名称 & ":" & device.设备名称 & "-" & "未检测")
            Catch ex As Exception
                MsgBox((device.串口名称 & "加载失败"), MsgBoxStyle.Critical)
            End Try
        Next
        ' The default selection is made before the sentinel is added. With no devices, nothing is
        ' preselected.
        If (Me.ComboBox1.Items.Count <> 0) Then
            Me.ComboBox1.SelectedIndex = 0
        End If
        If AllowEmptySelection Then
            Me.ComboBox1.Items.Add("无可用串口 ")
        End If
    End Sub
    Private Sub 串口选择_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        CheckForIllegalCrossThreadCalls = False
        LoadPorts()
        Try
            Me.Icon = Me.ExtractIcon(Me.Handle.ToInt32, Application.ExecutablePath, 16)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace

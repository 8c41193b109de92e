' Shows a dialog that lists the strings from _availableItems in a checked list box, pre-checking
' those also in _selectedItems, and lets the user search and check entries. The caller fills both
' lists and the Friend text fields before the form loads. Typing in TextBox1 highlights matches,
' either by built-in substring matching or through the 自定义搜索 event. Clicking Button1 rebuilds
' _selectedItems from the checked rows and returns OK.
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Friend Class 多选窗口s
    Private _availableItems As New List(Of String)
    Private _selectedItems As New List(Of String)
    Private _multiSelectEnabled As Boolean
    ''' <summary>
    ''' Set by the caller before Load, then copied into CALNONOR1.
    ''' </summary>
    Friend _selectedText As String
    ''' <summary>
    ''' Set by the caller before Load, then shown in Label1.
    ''' </summary>
    Friend _previousText As String
    ''' <summary>
    ''' When True, searching goes through the 自定义搜索 event instead of the built-in substring match.
    ''' </summary>
    Private _suppressEvents As Boolean
    ''' <summary>
    ''' The second list receives _availableItems and the third is a new empty list; handlers put
    ''' matches into the third list, which is then used to highlight rows.
    ''' </summary>
    Friend Event 自定义搜索(ByVal 关键字 As String, ByVal first As List(Of String), ByVal second As List(Of String))

    Public Function GetAvailableItems() As List(Of String)
        Return _availableItems
    End Function

    Public Function GetSelectedItems() As List(Of String)
        Return _selectedItems
    End Function

    Public Function GetMultiSelectEnabled() As Boolean
        Return _multiSelectEnabled
    End Function

    Public Sub SetMultiSelectEnabled(ByVal value As Boolean)
        _multiSelectEnabled = value
    End Sub

    Friend Function GetSuppressEvents() As Boolean
        Return _suppressEvents
    End Function

    Friend Sub SetSuppressEvents(ByVal value As Boolean)
        _suppressEvents = value
    End Sub

    Public Sub New()
        SetMultiSelectEnabled(False)
        SetSuppressEvents(False)
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub
    Private Sub 加载窗口(sender As Object, e As EventArgs) Handles Me.Load
        Me.BringToFront()
        If Not String.IsNullOrEmpty(_selectedText) Then _selectedText = _selectedText
        If Not String.IsNullOrEmpty(_previousText) Then Label1.Text = _previousText
        ' Rows are added in list order, so row index i lines up with _availableItems(i); the
        ' search and confirm handlers rely on this.
        GetAvailableItems().遍历(Sub(x)
                                  Dim index = CheckedListBox1.Items.Add(x)
                                  If GetSelectedItems().包含(x) Then CheckedListBox1.SetItemChecked(index, True)
                              End Sub)
        If Not String.IsNullOrEmpty(_selectedText) Then CALNONOR1.Text = _selectedText
        Me.KeyPreview = True
        Me.Activate()
        ' In this mode, Button1 starts disabled until at least one row is checked.
        If GetMultiSelectEnabled() Then
            Button1.Enabled = CheckedListBox1.CheckedItems.Count <> 0
        End If

    End Sub
    Private Sub 调整布局(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps Label1 10 pixels below the list box and TextBox1 3 pixels below Label1, both
        ' matching the list box width.
        Label1.SetBounds(CheckedListBox1.Left, CheckedListBox1.Top + CheckedListBox1.Height + 10, CheckedListBox1.Width, Label1.Height)
        TextBox1.SetBounds(Label1.Left, Label1.Top + Label1.Height + 3, Label1.Width, TextBox1.Height)
    End Sub
    Private Sub 显示窗口(sender As Object, e As EventArgs) Handles Me.Shown
        ' Clears any earlier search text and focuses the box so typing starts a search right away.
        TextBox1.Clear()
        TextBox1.Focus()
    End Sub
    Private Sub 搜索(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' A blank or whitespace-only search clears the highlight instead of matching everything.
        If Trim(TextBox1.Text).Length = 0 Then
            CheckedListBox1.ClearSelected()
            Return
        End If
        If GetSuppressEvents() Then
            Dim 匹配项目 As New List(Of String)
            RaiseEvent 自定义搜索(TextBox1.Text, GetAvailableItems(), 匹配项目)
            ' Invoke runs the highlight on the form's UI thread after the handlers return.
            Me.Invoke(New Action(Sub()
                                     If 匹配项目.Count = 0 Then
                                         CheckedListBox1.ClearSelected()
                                         Return
                                     End If
                                     For i = 0 To GetAvailableItems().Count - 1
                                         Dim 选中 = 匹配项目.包含(GetAvailableItems()(i))
                                         CheckedListBox1.SetSelected(i, 选中)
                                     Next
                                 End Sub))
        Else
            ' Matching is a case-insensitive substring test on the trimmed text. For items "Apple"
            ' and "Pineapple" and text " app ", the False case selects rows 0 and 1, while the
            ' True case selects only row 0, the first match.
            Select Case GetMultiSelectEnabled()
                Case False
                    For o = 0 To GetAvailableItems().Count - 1
                        If GetAvailableItems()(o).ToLower.Contains(Trim(TextBox1.Text).ToLower) Then
                            CheckedListBox1.SetSelected(o, True)
                        Else
                            CheckedListBox1.SetSelected(o, False)
                        End If
                    Next
                Case True
                    CheckedListBox1.ClearSelected()
                    For m = 0 To GetAvailableItems().Count - 1
                        If GetAvailableItems()(m).ToLower.Contains(Trim(TextBox1.Text).ToLower) Then
                            CheckedListBox1.SetSelected(m, True)
                            Exit For
                        End If
                    Next
            End Select
        End If
    End Sub

    Private Sub 确定(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        GetSelectedItems().清空()
        ' Checked state is read by index, so _selectedItems keeps list order, not the order in
        ' which rows were checked.
        GetAvailableItems().遍历(Sub(x, i)
                                  If CheckedListBox1.GetItemChecked(i) Then GetSelectedItems().添加(x, False)
                              End Sub)
        Me.DialogResult = DialogResult.OK

    End Sub
    Private Sub 取消(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub 多选框内改变内容(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged
        ' In this mode, every row except the selected one is unchecked, so at most the selected
        ' row stays checked. Button1 is enabled only while a row is checked.
        If GetMultiSelectEnabled() Then
            For i = 0 To CheckedListBox1.Items.Count - 1
                If i = CheckedListBox1.SelectedIndex Then Continue For
                CheckedListBox1.SetItemChecked(i, False)
            Next
            Button1.Enabled = CheckedListBox1.CheckedItems.Count <> 0
        End If
    End Sub
End Class
End Namespace

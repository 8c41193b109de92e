' On load, builds a query string from the four text boxes and passes it with LicenseData
' identifiers to DS单机授权.DSB感应; when 神扩展.不存在 rejects the result, activation data is written back
' and the form closes with OK, otherwise Timer1 starts. Each tick reads the clipboard and toggles
' a TabPage2 control. Only success sets _isInitializing, so any other close becomes Cancel.
Option Strict Off
Option Explicit On

Namespace ZENRILIN
Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub OnFormLoad(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            Dim str = String.Format("?k={0}&t={1}&m={2}&s={3}", 文本框1.Text, 文本框2.Text, 文本框3.Text, 文本框4.Text)
            Dim r As DS单机授权.授权结果 = DS单机授权.DSB感应(CType(LicenseData, DS单机授权验证).ID, str, CType(LicenseData, DS单机授权验证).特征码, CType(LicenseData, DS单机授权验证).软件名称)
            If Not 神扩展.神扩展.不存在(r) Then
                With CType(LicenseData, DS单机授权验证)
                    .已激活 = r.已激活
                    .可用天数 = CInt(r.可用天数)
                    ' The stored key is the whole query string, not a single text box value.
                    .密钥 = str
                End With
                ' Must precede DialogResult, since that assignment closes the form and
                ' OnFormClosing would otherwise replace OK with Cancel.
                _isInitializing = True
                DialogResult = System.Windows.Forms.DialogResult.OK
            ElseIf Not Timer1.Enabled Then
                Timer1.Start()
            End If
        Catch
        End Try
    End Sub

    Private Sub OnFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not _isInitializing Then
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub OnFormStartup(sender As Object, e As EventArgs)
        Me.OnShown(e)
    End Sub

    Private Sub OnFormRefresh(sender As Object, e As EventArgs)
        Me.Refresh()
    End Sub

    Private Sub OnFormActivated(sender As Object, e As EventArgs)
        Me.OnActivated(e)
    End Sub

    Private Sub OnFormDeactivate(sender As Object, e As EventArgs)
        Me.OnDeactivate(e)
    End Sub

    Private Sub RunVerification() Handles Timer1.Elapsed
        神扩展.神扩展.延时(1000, False)
        If Me.IsHandleCreated Then
            Try
                Dim key As String = Nothing
                ' Elapsed may run off the UI thread, so the clipboard is read through Invoke.
                Me.Invoke(New Action(Sub() key = Clipboard.GetText()))
                If key IsNot Nothing Then
                    Dim valid As Boolean = False
                    valid = String.Concat(key.Split(New String() {"", "", "", ""}, StringSplitOptions.None)).Length = 16
                    ' _isReady holds the last applied state, so the control changes only when
                    ' validity flips.
                    If valid <> _isReady Then
                        Me.TabPage2.Controls(0).Visible = valid
                        _isReady = valid
                    End If
                End If
            Catch ex As Exception
                写日志(ex.Message, "", "", Nothing)
                写日志(ex.StackTrace, "", "", Nothing)
            End Try
        End If
    End Sub

    Private Sub ShowProgress(text As String, index As Integer)
        Me.Controls(String.Format("", index + 1)).Text = text
    End Sub
End Class
End Namespace

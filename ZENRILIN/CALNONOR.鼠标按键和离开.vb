' Handles mouse and parent events for the control, and fills bound variables from a data row.
' Mouse-down removes inline link editors and caches a 数值调整 found under a left click, switching to
' a hand cursor. Mouse-up restores the arrow and clears that cache unless _activeLink or
' _cachedBounds is still set. Leaving the control and loading table data both pass (-1, -1) to
' HandleLinkClick, a point outside the client area.
Imports CT图形图像

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

    ''' <summary>
    ''' Resets the link state on every leave, but clears the buffer, hover info and font and
    ''' repaints the parent only when a back buffer exists.
    ''' </summary>
    Private Sub ClearLinkState(sender As Object, e As EventArgs) Handles Me.MouseLeave
        DSL.链接传入坐标 = New Point(-1, -1)
        Me.HandleLinkClick(New Point(-1, -1))
        If _backBuffer Is Nothing Then Return
        _backBuffer = Nothing
        _activeHoverInfo = Nothing
        _cachedFont = Nothing
        RaiseEvent 已从对象上移出鼠标(Me)
        Me.Parent.Invalidate()
    End Sub

    Private Sub BindHost(sender As Object, e As EventArgs) Handles Me.ParentChanged
        DSL.宿主 = Me.Parent
    End Sub

    Private Sub HandleMouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If Me.DesignMode Then Return
        Dim 参数 As Object()
        Dim 控件列表(Me.Controls.Count - 1) As Control
        ' Copies the children to an array first, because disposing a child removes it from
        ' Controls and would disturb a live enumeration.
        Me.Controls.CopyTo(控件列表, 0)
        For Each 控件 As Control In 控件列表
            If 控件.Tag Is Nothing Then Continue For
            If 控件.Tag.GetType.IsArray = False Then Continue For
            参数 = DirectCast(控件.Tag, Object())
            ' Only tags shaped as {变量绑定类.Value, 链接编辑} mark editors to remove; other tagged
            ' children stay.
            If Not TypeOf 参数(0) Is 变量绑定类.Value Then Continue For
            If Not TypeOf 参数(1) Is CT图形图像.彩色文字图像.链接编辑 Then Continue For
            控件.Hide()
            If 控件 IsNot Nothing Then 控件.Dispose()
        Next
        If e.Button <> MouseButtons.Left Then Return
        _lastMouseLocation = e.Location
        Dim 调整 As CT图形图像.彩色文字图像.数值调整 = DSL.获取指定坐标处的数值调整控件(e.Location)
        If 调整 Is Nothing Then Return
        _cachedText = 调整
        If Me.Cursor <> Cursors.Hand Then Me.Cursor = Cursors.Hand
        Me.Parent.Parent.Focus()
    End Sub

    Private Sub HandleMouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If Me.DesignMode Then Return
        ' Lets pending messages run before the checks, so state set by the handlers they trigger
        ' is seen here.
        Application.DoEvents()
        If _activeLink IsNot Nothing Then Return
        If _cachedBounds IsNot Nothing Then Return
        If Me.Cursor <> Cursors.Arrow Then Me.Cursor = Cursors.Arrow
        _cachedText = Nothing
    End Sub

    Private Sub RefreshWhenEnabled()
        If _isInitialized Then
            Me.Refresh()
        End If
    End Sub

    Private Sub OnHostLoaded(sender As Object, e As EventArgs)
        Me.HandleLinkClick(Me.PointToClient(MousePosition))
    End Sub

    Private Sub ResetLinkPosition()
        Me.HandleLinkClick(New Point(-1, -1))
    End Sub

    Public Sub PopulateFromTable(数据表 As DataTable, Optional 行号 As Integer = 0)
        If 数据表 Is Nothing Then Return
        If 数据表.Rows.Count = 0 Then Return
        If 数据表.Columns.Count = 0 Then Return
        Me.SuspendLayout()
        Try
            Dim 数据行 As DataRow = 数据表.Rows(行号)
            For 列 As Integer = 0 To 数据表.Columns.Count - 1
                Try
                    ' Columns without a matching variable are skipped. A failing column is
                    ' swallowed so later columns still load, and a 行号 outside the rows is caught
                    ' by the outer Try.
                    If Me.FindVariable(数据表.Columns(列).ColumnName) IsNot Nothing Then
                        Dim 值 As Object = 数据行(列)
                        If 值 IsNot Nothing Then
                            Me.FindVariable(数据表.Columns(列).ColumnName).值 = 值.ToString()
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        Me.HandleLinkClick(New Point(-1, -1))
        Me.ResumeLayout()
    End Sub

End Class
End Namespace

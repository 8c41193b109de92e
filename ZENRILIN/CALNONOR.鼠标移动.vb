' Handles mouse movement, layout, font changes and loading for a user control that shows linked
' text. On each move it probes the point in a fixed order (image link, then enabled link, then
' link editor), sets the cursor, and remembers the hovered link and editor in _activeLink and
' _cachedBounds so HandleLinkClick runs only when the hovered item changes. Layout and font
' changes call HandleLinkClick with a point outside the control. With _autoSize on, layout sets
' Height from the measured text.
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Class CALNONOR
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' A hit on an image link always returns early. The link and editor branches return only when
    ''' the hovered item changed and the new one exists. Any exception is swallowed.
    ''' </summary>
    Private Sub HandleMouseClick(b As Object, e As MouseEventArgs) Handles Me.MouseMove
        Dim 点击的图像链接 As CT图形图像.彩色文字图像.图像链接
        Dim 点击的链接 As CT图形图像.彩色文字图像.链接
        Dim 点击的编辑 As CT图形图像.彩色文字图像.链接编辑
        If DesignMode Then
            Return
        End If
        Try
            ' Runs before any probe, so hover state is refreshed even when a later branch returns.
            UpdateHoverState(e.Location)
            点击的图像链接 = FindImageLinkAt(e.Location)
            If 点击的图像链接 IsNot Nothing Then
                If Cursor <> Cursors.Hand Then
                    Cursor = Cursors.Hand
                End If
                Return
            End If
            点击的链接 = FindLinkAt(e.Location)
            ' This is a reference comparison, so moving within the same link changes nothing here.
            ' For example, going from no link to link A sets the Hand cursor and returns. Going
            ' from A to no link sets the Default cursor and falls through to the editor check.
            If CType(_activeLink, CT图形图像.彩色文字图像.链接) IsNot 点击的链接 Then
                HandleLinkClick(e.Location)
                ' Looked up again after HandleLinkClick rather than reusing 点击的链接.
                _activeLink = FindLinkAt(e.Location)
                Select Case 神扩展.神扩展.不存在(CType(_activeLink, CT图形图像.彩色文字图像.链接))
                    Case False
                        If Cursor <> Cursors.Hand Then
                            Cursor = Cursors.Hand
                        End If
                    Case True
                        If Cursor <> Cursors.Default Then
                            Cursor = Cursors.Default
                        End If
                End Select
                If 神扩展.神扩展.存在(点击的链接) Then
                    Return
                End If
            End If
            点击的编辑 = FindLinkEditorAt(e.Location)
            ' Follows the same pattern as links, but stores the probed editor directly.
            If CType(_cachedBounds, CT图形图像.彩色文字图像.链接编辑) IsNot 点击的编辑 Then
                HandleLinkClick(e.Location)
                _cachedBounds = 点击的编辑
                Select Case 神扩展.神扩展.不存在(CType(_cachedBounds, CT图形图像.彩色文字图像.链接编辑))
                    Case False
                        If Cursor <> Cursors.Hand Then
                            Cursor = Cursors.Hand
                        End If
                    Case True
                        If Cursor <> Cursors.Default Then
                            Cursor = Cursors.Default
                        End If
                End Select
                If 神扩展.神扩展.存在(点击的编辑) Then
                    Return
                End If
            End If
            ' While the left button is held, each move nudges the value according to direction.
            ' For example, X going from 100 to 103 against _lastMouseLocation passes True. A
            ' failed cast or adjustment is ignored.
            If _cachedText IsNot Nothing Then
                If e.Button = MouseButtons.Left Then
                    Try
                        If Cursor <> Cursors.IBeam Then
                            Cursor = Cursors.IBeam
                        End If
                        CType(_cachedText, CT图形图像.彩色文字图像.数值调整).AdjustValue(e.X > _lastMouseLocation.X)
                    Catch
                    End Try
                End If
            End If
            ' The area starts at _textOffset and is sized to the last drawn total. A pointer
            ' inside it gets IBeam, replacing any cursor set earlier in this move.
            If New Rectangle(_textOffset, DSL.上次绘制总尺寸).Contains(e.Location) Then
                If Cursor <> Cursors.IBeam Then
                    Cursor = Cursors.IBeam
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    '拆分 为了方便修改
    Private Function FindImageLinkAt(b As Point) As CT图形图像.彩色文字图像.图像链接
        Try
            ' Any lookup failure counts as no image link.
            Return DSL.获取指定坐标的图像链接(b)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function FindLinkAt(b As Point) As CT图形图像.彩色文字图像.链接
        Dim lj As CT图形图像.彩色文字图像.链接
        lj = DSL.获取指定坐标的链接(b)
        ' Disabled links are returned as Nothing, so they act like empty space.
        If lj Is Nothing Then
            Return Nothing
        ElseIf lj.Enabled Then
            Return lj
        Else
            Return Nothing
        End If
    End Function

    Private Function FindLinkEditorAt(b As Point) As CT图形图像.彩色文字图像.链接编辑
        Return DSL.获取指定坐标的链接编辑(b)
    End Function

    Private Sub HandleLayout(b As Object, e As EventArgs) Handles Me.Layout
        Dim 尺寸 As Size
        Dim 客户区 As Size
        If Width = 0 Then
            Return
        End If
        If Height = 0 Then
            Return
        End If
        If Not Visible Then
            Return
        End If
        If _isBorderVisible Then
            Return
        End If
        If Not _isLayoutPending Then
            HandleLinkClick(New Point(-1, -1))
        End If
        ' With a layout pending, the HandleLinkClick call above is skipped and the height is left
        ' unchanged.
        If _isLayoutPending Then
            Return
        End If
        If Not _autoSize Then
            Return
        End If
        客户区 = ClientSize
        尺寸 = CT图形图像.MeasureTextSize(DirectCast(_accessibleText, String), Font, 客户区.Width - _textOffset.X) + New Size(4, 2) + New Size(_textOffset.X, _textOffset.Y)
        Height = 尺寸.Height
    End Sub

    Protected Overrides Sub OnFontChanged(b As EventArgs)
        Call MyBase.OnFontChanged(b)
        Invalidate()
        ' (-1,-1) lies outside the control, so no link can be found there.
        HandleLinkClick(New Point(-1, -1))
    End Sub

    Private Sub AddLink(链接 As CT图形图像.彩色文字图像.链接)
        _links.Add(链接)
    End Sub

    Private Sub 请求图像_(地址 As String, ByRef 图像 As Bitmap)
        ' Passed ByRef so a handler can hand the bitmap back to the caller.
        RaiseEvent 请求图像(Me, 地址, 图像)
    End Sub

    Private Sub HandleLoad(b As Object, e As EventArgs) Handles Me.Load
        InitializeControls()
        Me.Text = Replace(Text, IntConstOps.DecodeString(2534, IntConstOps.Table), IntConstOps.DecodeString(572, IntConstOps.Table))
    End Sub

End Class
End Namespace

' Paints the control's text and handles left clicks on it. OnPaint can draw a cached bitmap first,
' then either pushes the control's link, underline, font and alignment settings into DSL and lets
' DSL draw, or falls back to a plain DrawString. After painting it resets the pending-links flag
' and may re-run ApplyLayout. InitLayout gives DSL the parent as its 宿主. A click is tested against
' link editors, then links, then image links.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports ZENRILIN.CT图形图像.彩色文字图像

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

    Protected Overrides Sub OnPaint(ByVal b As PaintEventArgs)
        ' Painting stops early when hidden, auto-sizing or without an edit target; otherwise
        ' _links is cleared on every paint.
        If Not Visible Then Exit Sub
        If _isAutoSize Then Exit Sub
        If _editTarget Is Nothing Then Exit Sub
        _links.Clear()
        Try
            Dim g As Graphics = b.Graphics
            g.SetClip(New Rectangle(0, 0, Width, Height))
            g.TextRenderingHint = _textRenderingHint
            If _hitTestCache IsNot Nothing Then
                Using bmp As Bitmap = RenderTagBitmap()
                    ' Source and destination rectangles match, so the bitmap is copied pixel for
                    ' pixel without scaling.
                    g.DrawImage(bmp, New Rectangle(0, 0, Width, Height), New Rectangle(0, 0, Width, Height), GraphicsUnit.Pixel)
                End Using
            End If
            If _isActivated Then
                If _hasPendingLinks Then
                    ' The CHValue cache is cleared only while links are pending; the flag is reset
                    ' after the base paint.
                    DSL.清理CHValue缓存()
                End If
                With DSL
                    .链接下划线偏移 = _baseOffset
                    .链接热点颜色 = _hoverColor
                    .字体 = Font
                    .行居中对齐 = _alignment
                    .链接下划线 = _underlineStyle
                    .链接颜色 = _activeColor
                    ' Style 始终隐藏 forces a transparent underline, so _underlineColor is ignored.
                    .链接下划线颜色 = If(_underlineStyle = CT图形图像.彩色文字图像._下划线.始终隐藏, Color.Transparent, _underlineColor)
                    .文字清晰度 = _textRenderingHint
                End With
                If _hasCustomColor Then
                    ' The text area is the client area minus Padding, shifted by _textOffset. For
                    ' example, Width 200 with 5 px padding on each side gives width 190, starting
                    ' at _textOffset.X + 5.
                    DSL.绘制到Graphic(g,
                        New Rectangle(_textOffset.X + Padding.Left,
                            _textOffset.Y + Padding.Top,
                            Width - Padding.Left - Padding.Right,
                            Height - Padding.Top - Padding.Bottom),
                        DirectCast(_accessibleText, String), ForeColor, _linkColor,
                        True, Not Enabled)
                Else
                    DSL.绘制到Graphic(g,
                        New Rectangle(_textOffset.X + Padding.Left,
                            _textOffset.Y + Padding.Top,
                            Width - Padding.Left - Padding.Right,
                            Height - Padding.Top - Padding.Bottom),
                        DirectCast(_accessibleText, String), ForeColor,
                        True, Not Enabled)
                End If
                _bottomY = DSL._底部Y坐标
            Else
                ' The fallback ignores Padding and _textOffset and uses Transparent when no custom
                ' color is set.
                Using format As New StringFormat
                    format.Alignment = StringAlignment.Near
                    format.LineAlignment = StringAlignment.Near
                    g.DrawString(DirectCast(_accessibleText, String), Font,
                        New Rectangle(0, 0, Width, Height), ForeColor,
                        If(_hasCustomColor, _linkColor, Color.Transparent),
                        format)
                End Using
            End If
        Catch ex As Exception
        End Try
        ' Drawing errors are swallowed, so the base paint and layout still run.
        MyBase.OnPaint(b)
        _hasPendingLinks = False
        ' Outside a layout pass the size follows what was just drawn (_bottomY).
        If Not _isBorderVisible Then
            ApplyLayout()
        End If
    End Sub

    Protected Overrides Sub InitLayout()
        MyBase.InitLayout()
        If Parent IsNot Nothing Then
            DSL.宿主 = Parent
        End If
    End Sub

    Private Sub HandleLinkClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        ' Each match exits, so a click triggers at most one action. The editor needs focus and
        ' non-empty Text before links are tried.
        Dim edit As 链接编辑 = FindLinkEditorAt(e.Location)
        If edit IsNot Nothing AndAlso Focused AndAlso Text.Length <> 0 Then
            BuildBindingControls(edit)
            Exit Sub
        End If

        Dim link As 链接 = FindLinkAt(e.Location)
        If link IsNot Nothing Then
            RaiseEvent 点击链接(Me, link)
            Exit Sub
        End If

        Dim imageLink As 图像链接 = FindImageLinkAt(e.Location)
        If imageLink IsNot Nothing Then
            RaiseEvent 点击图像链接(Me, imageLink)
        End If
    End Sub

End Class
End Namespace

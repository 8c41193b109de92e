' Renders the control's design-time look into a new bitmap the size of the control and installs it
' as the background image. When a hit-test cache exists, a tag bitmap is copied in first as the
' base layer. The text is then drawn either through DSL, configured from the control's fields, or
' with a plain top-left DrawString. The previous image is disposed only after its replacement is
' in place.
Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits System.Windows.Forms.UserControl

    Private Sub RenderLabel()

        Try

            ' Runs only in the designer, with auto-size on and an edit target set; otherwise the
            ' background is left as it was.
            If Me.DesignMode Then

                If _isAutoSize Then

                    If _editTarget IsNot Nothing Then

                        ' The old image is held so it can be disposed only after BackgroundImage
                        ' points to the new one, so the control never shows a disposed image.
                        Dim oldImage As Image = TryCast(_image, Image)

                        _image = Nothing

                        _links.Clear()

                        _image = New Bitmap(Me.Width, Me.Height)

                        Using canvas As Graphics = Graphics.FromImage(DirectCast(_image, Image))

                            canvas.SetClip(New Rectangle(0, 0, Me.Width, Me.Height))

                            canvas.TextRenderingHint = _textRenderingHint

                            If _hitTestCache IsNot Nothing Then

                                Using baseImage As Bitmap = Me.RenderTagBitmap()

                                    ' Source and destination rectangles are the same, so the tag
                                    ' bitmap is copied pixel for pixel with no scaling, cropped to
                                    ' the control's size.
                                    canvas.DrawImage(baseImage, New Rectangle(0, 0, Me.Width, Me.Height), New Rectangle(0, 0, Me.Width, Me.Height), GraphicsUnit.Pixel)

                                End Using

                            End If

                            If _isActivated Then

                                Dim ch As CT图形图像.彩色文字图像 = DSL

                                ch.链接下划线偏移 = _baseOffset

                                ch.链接热点颜色 = _hoverColor

                                ch.字体 = Me.Font

                                ch.行居中对齐 = _alignment

                                ch.链接下划线 = _underlineStyle

                                ch.链接颜色 = _activeColor

                                Dim cx As CT图形图像.彩色文字图像 = ch

                                Dim CXY As Color

                                ' When the underline style is 始终隐藏, the underline colour becomes
                                ' Color.Empty; otherwise _underlineColor is used.
                                If _underlineStyle = CT图形图像.彩色文字图像._下划线.始终隐藏 Then

                                    CXY = Color.Empty

                                Else

                                    CXY = _underlineColor

                                End If

                                cx.链接下划线颜色 = CXY

                                ch.文字清晰度 = _textRenderingHint

                                If _hasCustomColor Then

                                    ' The text area is the control minus its padding, shifted by
                                    ' _textOffset. For example, a 200×100 control with padding 5
                                    ' left and right, 4 top and bottom, and an offset of (2,3)
                                    ' gives a rectangle at (7,7) sized 190×92.
                                    DSL.绘制到Graphic(canvas, New Rectangle(_textOffset.X + Me.Padding.Left, _textOffset.Y + Me.Padding.Top, Me.Width - Me.Padding.Left - Me.Padding.Right, Me.Height - Me.Padding.Top - Me.Padding.Bottom), DirectCast(_accessibleText, String), Me.ForeColor, _linkColor, True, Not Me.Enabled)

                                Else

                                    DSL.绘制到Graphic(canvas, New Rectangle(_textOffset.X + Me.Padding.Left, _textOffset.Y + Me.Padding.Top, Me.Width - Me.Padding.Left - Me.Padding.Right, Me.Height - Me.Padding.Top - Me.Padding.Bottom), DirectCast(_accessibleText, String), Me.ForeColor, True, Not Me.Enabled)

                                End If

                            Else

                                Using 格式 As New StringFormat

                                    格式.LineAlignment = StringAlignment.Near

                                    格式.Alignment = StringAlignment.Near

                                    ' This path ignores padding and _textOffset and uses
                                    ' _linkColor only when _hasCustomColor is set.
                                    canvas.DrawString(DirectCast(_accessibleText, String), Me.Font, New Rectangle(0, 0, Me.Width, Me.Height), Me.ForeColor, If(_hasCustomColor, _linkColor, Color.Empty), 格式)

                                End Using

                            End If

                        End Using

                        Me.BackgroundImage = DirectCast(_image, Image)

                        If oldImage IsNot Nothing Then oldImage.Dispose()

                    End If

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
End Namespace

' Provides a modal overlay form that dims an owner form's client area, either leaving chosen
' controls visible through holes and drawing an optional image on top, or showing centred outlined
' text. ShowAsync and SetTextAsync store their settings in fields, subscribe to the owner's
' Resize, VisibleChanged and Disposed events, render once into ScreenBim through DrawMask or
' DrawTextMask, await the optional beforeShow callback, then show the mask as a dialog of the
' owner. 设置文本 later redraws the text through UpdateTextMask. The owner handlers are removed when
' the mask closes, is disposed or is clicked while _isDraggable is set.
Imports System.ComponentModel
Imports ZENRILIN.图形图像
Namespace ZENRILIN
''' <summary>
''' Borderless overlay sized to the owner's client area and painted as a per-pixel-alpha bitmap
''' through 神扩展.透明窗体样式显示图像. Call ShowAsync or SetTextAsync once per instance: each call adds
''' another set of owner handlers, and each RemoveHandler pass removes only one set.
''' </summary>
Public Class 遮罩层

    ''' <summary>
    ''' Owner form. Every size and position of the mask comes from its client area in screen
    ''' coordinates.
    ''' </summary>
    Private wx As Form
    ''' <summary>
    ''' Controls whose client rectangles become holes in the dimming. They are added to the same
    ''' path as the full rectangle, and with the path's default alternate fill mode a pixel inside
    ''' two rectangles is not filled. Where two controls overlap, the overlap lies in three
    ''' rectangles and is dimmed again.
    ''' </summary>
    Private _bottoCon() As Control
    ''' <summary>
    ''' Dimming strength. It is clamped to 0..1 before use, so 0.8 gives alpha CInt(204.0) = 204 and
    ''' 1.5 gives 255.
    ''' </summary>
    Private FadeLevel As Single
    Private ScreenBim As Bitmap
    ''' <summary>
    ''' True for a transparent background. It skips the alpha-1 base fill and the control captures,
    ''' and MaskVisibleChanged keeps the mask visible.
    ''' </summary>
    Private SFstop As Boolean
    ''' <summary>
    ''' Set after the first fade-in, so the fade runs at most once per instance.
    ''' </summary>
    Private _fadedIn As Boolean
    Private _fadeInEnabled As Boolean
    ''' <summary>
    ''' Optional image drawn above the dimming, with its top-left corner at ImagePoint in mask
    ''' coordinates.
    ''' </summary>
    Private shotBuffer As Bitmap
    Private ImagePoint As Point
    ''' <summary>
    ''' When true, a left click on the mask removes the owner handlers and closes it.
    ''' </summary>
    Friend _isDraggable As Boolean
    ''' <summary>
    ''' Text settings stored by SetTextAsync or the five-argument 设置文本, and reused by the
    ''' one-argument 设置文本.
    ''' </summary>
    Private Txcolor As Color
    Private BxColor As Color
    Private TxtFont As Font
    Private Herad As Drawing.Text.TextRenderingHint

    Private Sub OwnerDisposed(b As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Removes one set of owner handlers. It is skipped once the owner is disposed, and any error
    ''' is ignored.
    ''' </summary>
    Private Sub MaskClosing(b As Object, e As System.Windows.Forms.FormClosingEventArgs)
        Try
            If wx IsNot Nothing AndAlso Not wx.IsDisposed Then
                RemoveHandler wx.Resize, AddressOf OwnerResize
                RemoveHandler wx.VisibleChanged, AddressOf OwnerVisibleChanged
                RemoveHandler wx.Disposed, AddressOf OwnerDisposed
            End If
        Catch Wrary As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With a transparent background, any visibility change sets Visible back to True. A Hide,
    ''' including the one from OwnerVisibleChanged, therefore does not stick.
    ''' </summary>
    Private Sub MaskVisibleChanged(b As Object, e As EventArgs)
        If SFstop Then
            Me.Visible = True
        End If
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True ' 表示窗体可以在获取焦点时不被激活
        End Get
    End Property

    ''' <summary>
    ''' Redraws on the caller's thread with the stored settings. Before any settings are stored
    ''' TxtFont is Nothing, so non-blank text fails, and the error is swallowed.
    ''' </summary>
    Public Sub 设置文本(ByVal 文本内容 As String)
        Try
            UpdateTextMask(文本内容, Txcolor, BxColor, TxtFont, Herad)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the settings first, so later one-argument calls reuse them.
    ''' </summary>
    Public Sub 设置文本(ByVal 文本内容 As String, ByVal 文字颜色 As Color, ByVal 文字描边 As Color, ByVal 字体 As Font, Render As Drawing.Text.TextRenderingHint)
        Try
            Txcolor = 文字颜色 '文字的颜色
            BxColor = 文字描边
            TxtFont = 字体 '文字字体 方便以后修改调用，不用再多加一个参数
            Herad = Render '加上文本填充模式，要不锯齿邪恶
            ' Invoke moves the redraw onto the mask's thread. It throws if the handle is not
            ' created yet, and that error goes to 调试.信息框.
            Me.Invoke(New CompletionHandler(Sub() UpdateTextMask(文本内容, Txcolor, BxColor, TxtFont, Herad)))
        Catch ex As Exception
            调试.信息框(ex.Message, "", "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes and positions the mask over the owner's client area and paints base fill, control
    ''' captures, dimming and overlay image into ScreenBim in that order. It then displays the
    ''' bitmap, with a fade-in on the first call when enabled.
    ''' </summary>
    Private Sub DrawMask()
        Try
            If wx Is Nothing Then Exit Sub
            If wx.IsDisposed Then Exit Sub
            Dim value As Single = FadeLevel '记录渐现过度
            value = If(value < 0.0F, 0.0F, value)
            value = If(value > 1.0F, 1.0F, value)
            '无边框
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            TopMost = wx.TopMost
            Me.Size = wx.ClientSize
            '屏幕截图
            ScreenBim = Nothing
            ' Same size as the owner's client area, because Me.Size was set just above.
            ScreenBim = New Bitmap(Me.Width, Me.Height)
            Using GezSSD As Graphics = Graphics.FromImage(ScreenBim)
                GezSSD.Clip = New Region(New Rectangle(0, 0, ScreenBim.Width, ScreenBim.Height))
                If Not SFstop Then
                    ' Gives every pixel an alpha of at least 1, so no pixel of the displayed
                    ' bitmap is fully transparent.
                    GezSSD.FillRectangle(New SolidBrush(Color.FromArgb(1, Color.Black)), New Rectangle(0, 0, Me.Width, Me.Height))
                End If
                Using maskPath As New Drawing2D.GraphicsPath
                    maskPath.AddRectangle(New Rectangle(0, 0, Me.Width, Me.Height))
                    If _bottoCon IsNot Nothing AndAlso _bottoCon.Length <> 0 Then
                        For Each Item As Control In _bottoCon
                            ' GetControlArea gives the control's position relative to the owner's
                            ' client origin, which is also the bitmap's origin.
                            Dim Area As Rectangle = GetControlArea(Item)
                            maskPath.AddRectangle(Area)
                            If Not SFstop Then
                                ' The captured control pixels fill its hole. The path fill below
                                ' skips the hole, so the capture stays at full opacity.
                                GezSSD.DrawImage(CaptureControl(Item), Area, New Rectangle(0, 0, Area.Width, Area.Height), GraphicsUnit.Pixel)
                            End If
                        Next
                    End If
                    '获得透明度与渐隐过度
                    GezSSD.FillPath(New SolidBrush(Color.FromArgb(CInt(255 * value), Color.Black)), maskPath)
                End Using
                ' Drawn last, so the image sits above the dimming. A failure here only drops the
                ' image.
                Try
                    If shotBuffer IsNot Nothing Then
                        GezSSD.DrawImage(shotBuffer, New Rectangle(ImagePoint.X, ImagePoint.Y, shotBuffer.Width, shotBuffer.Height), New Rectangle(0, 0, shotBuffer.Width, shotBuffer.Height), GraphicsUnit.Pixel)
                    End If
                Catch ex As Exception
                End Try
            End Using
            Me.Refresh()
            ' Places the mask at the owner's client origin in screen coordinates, for example
            ' (108,131) when the client area starts there on screen.
            Me.Location = wx.PointToScreen(New Point(0, 0))
            ' Shows frames at alpha 0, 25, … 250, which is 11 frames with 30 ms sleeps, about 330
            ' ms blocking this thread. The next step, 275, ends the loop, so 255 is reached only
            ' by the call after it.
            If _fadeInEnabled AndAlso Not _fadedIn Then
                Dim alpha As Integer = 0
                Do
                    神扩展.神扩展.透明窗体样式显示图像(Me, ScreenBim, CByte(alpha))
                    Threading.Thread.Sleep(30)
                    alpha += 25
                Loop While alpha <= 255
                _fadedIn = True
            End If
            神扩展.神扩展.透明窗体样式显示图像(Me, ScreenBim, 255)
        Catch ex As Exception
        End Try
    End Sub

    '@@ 文本类渐现动画
    Private Sub DrawTextMask(ByVal 文本内容 As String,
                             ByVal 文字颜色 As Color, ByVal 文字描边 As Color, ByVal 字体 As Font, Render As Drawing.Text.TextRenderingHint)
        Try
            Dim value As Single = FadeLevel '记录渐现过度
            value = If(value < 0.0F, 0.0F, value)
            value = If(value > 1.0F, 1.0F, value)
            '无边框
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            TopMost = wx.TopMost
            Me.Size = wx.ClientSize
            '屏幕截图
            ScreenBim = Nothing
            ScreenBim = New Bitmap(Me.Width, Me.Height)
            Using GezSSD As Graphics = Graphics.FromImage(ScreenBim)
                GezSSD.Clip = New Region(New Rectangle(0, 0, ScreenBim.Width, ScreenBim.Height))
                If Not SFstop Then
                    GezSSD.FillRectangle(New SolidBrush(Color.FromArgb(1, Color.Black)), New Rectangle(0, 0, Me.Width, Me.Height))
                End If
                '获得透明度与渐隐过度
                GezSSD.FillRectangle(New SolidBrush(Color.FromArgb(CInt(255 * value), Color.Black)), New Rectangle(0, 0, Me.Width, Me.Height))
                ' Text that is Nothing, empty or only spaces leaves just the dimming.
                If 文本内容 IsNot Nothing AndAlso Len(Trim(文本内容)) <> 0 Then
                    Dim TextAreact As New CT图形图像.彩色文字图像
                    '获取将要写入文本的实际大小
                    Dim ShotWrite As Size = CT图形图像.MeasureTextWithGraphics(GezSSD, 文本内容, 字体, Integer.MaxValue)
                    ' Pads the measured size by one font height on each side. For example, 200×30
                    ' text with a 20-pixel font gives a 240×70 bitmap.
                    Using TextImage As New Bitmap(ShotWrite.Width + 字体.Height * 2, ShotWrite.Height + 字体.Height * 2)
                        '绘制文本
                        Using gez As Graphics = Graphics.FromImage(TextImage)
                            TextAreact.字体 = 字体
                            TextAreact.文字清晰度 = Render
                            TextAreact.绘制到Graphic(gez, New Rectangle(0, 0, TextImage.Width, TextImage.Height), 文本内容, 文字颜色, 文字描边, True, False)
                        End Using
                        ' Centres the text image. On an 800×600 mask the 240×70 image goes to
                        ' (280,265). A text image larger than the mask gets a negative offset and
                        ' is clipped.
                        GezSSD.DrawImage(TextImage, New Rectangle(CInt((Me.Width - TextImage.Width) / 2), CInt((Me.Height - TextImage.Height) / 2), TextImage.Width, TextImage.Height), New Rectangle(0, 0, TextImage.Width, TextImage.Height), GraphicsUnit.Pixel)
                    End Using
                End If
            End Using
            Me.Refresh()
            Me.Location = wx.PointToScreen(New Point(0, 0))
            If _fadeInEnabled AndAlso Not _fadedIn Then
                Dim alpha As Integer = 0
                Do
                    神扩展.神扩展.透明窗体样式显示图像(Me, ScreenBim, CByte(alpha))
                    Threading.Thread.Sleep(30)
                    alpha += 25
                Loop While alpha <= 255
                _fadedIn = True
            End If
            神扩展.神扩展.透明窗体样式显示图像(Me, ScreenBim, 255)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Repaints at the current mask size without resizing, moving or fading. The old bitmap is
    ''' disposed first, and the final display is marshalled to the mask's thread by Invoke.
    ''' </summary>
    Private Sub UpdateTextMask(ByVal 文本内容 As String,
                             ByVal 文字颜色 As Color, ByVal 文字描边 As Color, ByVal 字体 As Font, Render As Drawing.Text.TextRenderingHint)
        Try
            Dim value As Single = FadeLevel '记录渐现过度
            value = If(value < 0.0F, 0.0F, value)
            value = If(value > 1.0F, 1.0F, value)
            '屏幕截图
            If ScreenBim IsNot Nothing Then ScreenBim.Dispose()
            ScreenBim = Nothing
            ScreenBim = New Bitmap(Me.Width, Me.Height)
            Using GezSSD As Graphics = Graphics.FromImage(ScreenBim)
                Using clipRegion As New Region(New Rectangle(0, 0, ScreenBim.Width, ScreenBim.Height))
                    GezSSD.Clip = clipRegion
                End Using
                If Not SFstop Then
                    Using faintBrush As New SolidBrush(Color.FromArgb(1, Color.Black))
                        GezSSD.FillRectangle(faintBrush, New Rectangle(0, 0, Me.Width, Me.Height))
                    End Using
                End If
                '获得透明度与渐隐过度
                Using maskBrush As New SolidBrush(Color.FromArgb(CInt(255 * value), Color.Black))
                    GezSSD.FillRectangle(maskBrush, New Rectangle(0, 0, Me.Width, Me.Height))
                End Using
                If 文本内容 IsNot Nothing AndAlso Len(Trim(文本内容)) <> 0 Then
                    Dim TextAreact As New CT图形图像.彩色文字图像
                    '获取将要写入文本的实际大小
                    Dim ShotWrite As Size = CT图形图像.MeasureTextWithGraphics(GezSSD, 文本内容, 字体, Integer.MaxValue)
                    Using TextImage As New Bitmap(ShotWrite.Width + 字体.Height * 2, ShotWrite.Height + 字体.Height * 2)
                        '绘制文本
                        Using gez As Graphics = Graphics.FromImage(TextImage)
                            TextAreact.字体 = 字体
                            TextAreact.文字清晰度 = Render
                            TextAreact.绘制到Graphic(gez, New Rectangle(0, 0, TextImage.Width, TextImage.Height), 文本内容, 文字颜色, 文字描边, True, False)
                        End Using
                        GezSSD.DrawImage(TextImage, New Rectangle(CInt((Me.Width - TextImage.Width) / 2), CInt((Me.Height - TextImage.Height) / 2), TextImage.Width, TextImage.Height), New Rectangle(0, 0, TextImage.Width, TextImage.Height), GraphicsUnit.Pixel)
                    End Using
                End If
            End Using
            ' Invoke waits for the display call to finish, so ScreenBim is not replaced while it
            ' is in use.
            Me.Invoke(New CompletionHandler(Sub() 神扩展.神扩展.透明窗体样式显示图像(Me, ScreenBim, 255)))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Converts a control's client origin to owner-client coordinates. For example, a control at
    ''' screen (300,250) on an owner at (100,120) gives (200,130) with the control's client width
    ''' and height.
    ''' </summary>
    Private Function GetControlArea(b As Control) As Rectangle
        Try
            Dim Bx As Point = b.PointToScreen(New Point(0, 0))
            Dim ffdc As Point = wx.PointToScreen(New Point(0, 0))
            Return New Rectangle(Bx.X - ffdc.X, Bx.Y - ffdc.Y, b.ClientRectangle.Width, b.ClientRectangle.Height)
        Catch Wrary As Exception
            ' A 1×1 rectangle at (-1,-1) lies outside the bitmap, so a failed control leaves no
            ' visible hole.
            Return New Rectangle(-1, -1, 1, 1)
        End Try
    End Function

    ''' <summary>
    ''' Only moves the mask with the owner. Its size and image stay as last drawn.
    ''' </summary>
    Private Sub OwnerResize(b As Object, e As EventArgs)
        Me.Location = wx.PointToScreen(New Point(0, 0))
    End Sub

    ''' <summary>
    ''' Hides the mask whenever the owner's visibility changes, in either direction.
    ''' </summary>
    Private Sub OwnerVisibleChanged(b As Object, e As EventArgs)
        Me.Hide()
    End Sub

    Private Sub MaskMouseClick(b As Object, e As MouseEventArgs)
        If _isDraggable AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            Try
                If wx Is Nothing Then Return
                If wx.IsDisposed Then Return
                RemoveHandler wx.Resize, AddressOf OwnerResize
                RemoveHandler wx.VisibleChanged, AddressOf OwnerVisibleChanged
                RemoveHandler wx.Disposed, AddressOf OwnerDisposed
            Catch Wrary As Exception
            End Try
            ' Closes the mask even when removing the handlers failed.
            Me.Close()
        End If
    End Sub

    Private Sub MaskDisposed(b As Object, e As EventArgs)
        Try
            If wx IsNot Nothing AndAlso Not wx.IsDisposed Then
                RemoveHandler wx.Resize, AddressOf OwnerResize
                RemoveHandler wx.VisibleChanged, AddressOf OwnerVisibleChanged
                RemoveHandler wx.Disposed, AddressOf OwnerDisposed
            End If
        Catch Wrary As Exception
        End Try
    End Sub

    '@@ 窗体渐现动画
    Friend Async Function ShowAsync(ByVal ownerForm As Form, ByVal coverControls() As Control,
                               Optional ByVal useTransparentBackground As Boolean = False, Optional ByVal overlayImage As Bitmap = Nothing,
                               Optional ByVal locationX As Integer = 0, Optional ByVal locationY As Integer = 0,
                               Optional ByVal maskOpacity As Single = 0.8F, Optional ByVal hasBorder As Boolean = False,
                               Optional ByVal allowDrag As Boolean = False,
                               Optional beforeShow As Func(Of 遮罩层, Task) = Nothing) As Task
        ' Every field is set before DrawMask, which reads them all. beforeShow runs after the
        ' first render but before the dialog opens.
        Try
            _isDraggable = allowDrag
            wx = ownerForm
            _bottoCon = coverControls
            FadeLevel = maskOpacity
            SFstop = useTransparentBackground
            ' The hasBorder argument turns on the one-time fade-in.
            _fadeInEnabled = hasBorder
            shotBuffer = Nothing
            shotBuffer = overlayImage
            ImagePoint = New Point(locationX, locationY)
            AddHandler ownerForm.Resize, AddressOf OwnerResize
            AddHandler ownerForm.VisibleChanged, AddressOf OwnerVisibleChanged
            AddHandler ownerForm.Disposed, AddressOf OwnerDisposed
            DrawMask()
            If beforeShow IsNot Nothing Then
                Await beforeShow.Invoke(Me)
            End If
            ' Shown modal to the owner: the task ends when the mask is closed.
            Me.ShowDialog(ownerForm)
        Catch ex As Exception
        End Try
    End Function

    Friend Async Function SetTextAsync(ByVal ownerForm As Form, ByVal maskText As String,
                               ByVal textColor As Color, ByVal outlineColor As Color,
                               ByVal textFont As Font, ByVal textRenderingHint As Drawing.Text.TextRenderingHint,
                               Optional ByVal maskOpacity As Single = 0.8F, Optional ByVal hasBorder As Boolean = False,
                               Optional ByVal allowDrag As Boolean = False,
                               Optional beforeShow As Func(Of 遮罩层, Task) = Nothing) As Task
        Try
            Txcolor = textColor
            BxColor = outlineColor
            TxtFont = textFont
            Herad = textRenderingHint
            _isDraggable = allowDrag
            wx = ownerForm
            FadeLevel = maskOpacity
            ' The text mask always paints the alpha-1 base fill. Clearing shotBuffer leaves no
            ' image from an earlier ShowAsync call.
            SFstop = False
            _fadeInEnabled = hasBorder
            shotBuffer = Nothing
            AddHandler ownerForm.Resize, AddressOf OwnerResize
            AddHandler ownerForm.VisibleChanged, AddressOf OwnerVisibleChanged
            AddHandler ownerForm.Disposed, AddressOf OwnerDisposed
            DrawTextMask(maskText, textColor, outlineColor, textFont, textRenderingHint)
            If beforeShow IsNot Nothing Then
                Await beforeShow.Invoke(Me)
            End If
            ' Shown modal to the owner: the task ends when the mask is closed.
            Me.ShowDialog(ownerForm)
        Catch ex As Exception
        End Try
    End Function

End Class
End Namespace

Namespace ZENRILIN
Partial Class DragWindow

    ''' <summary>
    ''' Scales 255 into the alpha byte in Timer3_Tick, so it must stay between 0 and 1 or CByte
    ''' overflows.
    ''' </summary>
    Public Shadows Opacity As Single
    ''' <summary>
    ''' Cursor point inside the image; (-1, -1) means center the image on the cursor.
    ''' </summary>
    Public DragOffset As Point

    Private Sub DragWindow_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.Visible Then
            ' A window without an image hides itself again, since the tick handlers place and size
            ' it by that image.
            If Me.BackgroundImage Is Nothing Then
                Me.Hide()
            End If
            Me.TopMost = True
            Me.BringToFront()
        End If
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            ' Showing this window does not take focus from the active window.
            Return True
        End Get
    End Property

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' naechste position berechnen
        Dim newPos As Point = Control.MousePosition
        If DragOffset = New Point(-1, -1) Then
            ' With the cursor at (100, 100) and a 40×20 image, the window moves to (80, 90).
            newPos.Offset(CInt(-Me.BackgroundImage.Width / 2), CInt(-Me.BackgroundImage.Height / 2))
        Else
            newPos.Offset(-DragOffset.X, -DragOffset.Y)
        End If

        ' position aendern?
        If Me.Location <> newPos Then

            Me.Location = newPos

        End If

    End Sub

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim newPos As Point = Control.MousePosition
        If DragOffset = New Point(-1, -1) Then
            newPos.Offset(CInt(-Me.BackgroundImage.Width / 2), CInt(-Me.BackgroundImage.Height / 2))
        Else
            newPos.Offset(-DragOffset.X, -DragOffset.Y)
        End If

        Me.Location = newPos
        神扩展.神扩展.透明窗体样式显示图像(Me, CType(Me.BackgroundImage, Bitmap), CByte(&HFFS * Opacity))
        Me.Size = Me.BackgroundImage.Size
        ' After this placement and draw, Timer1 keeps the window on the cursor.
        Me.Timer1.Enabled = True

    End Sub

End Class
End Namespace

Namespace ZENRILIN

    ''' <summary>The two picture steps DS容器's face (DS容器.vb) applies after drawing: zoom and grey when disabled.</summary>
    Partial Friend Class DS容器

        ''' <summary>图像内容按 倍数 缩放后居中画回同样大小的图像</summary>
        Private Shared Sub GetRoundBitmap(ByRef 图像 As Bitmap, 倍数 As Single)
            Dim 结果 As New Bitmap(图像.Width, 图像.Height)
            Using g = Graphics.FromImage(结果)
                Dim w = CInt(图像.Width * 倍数), h = CInt(图像.Height * 倍数)
                g.DrawImage(图像, New Rectangle((图像.Width - w) \ 2, (图像.Height - h) \ 2, w, h))
            End Using
            图像.Dispose()
            图像 = 结果
        End Sub

        ''' <summary>换成灰度图像</summary>
        Private Shared Sub ToGrayBitmap(ByRef 图像 As Bitmap)
            图像 = 神扩展.神扩展.灰度(图像)
        End Sub

    End Class

End Namespace

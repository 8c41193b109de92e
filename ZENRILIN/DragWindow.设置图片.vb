Namespace ZENRILIN

    Partial Class DragWindow

        ''' <summary>拖放预览的图像：以它作为窗体外观，跟随鼠标 (控件 拖放数据获取工具, 控件.拖放数据.vb)</summary>
        Public Sub 设置图片(图片 As Image)
            Me.BackgroundImage = 图片
            ' Runs the timer's tick handler at once instead of waiting for the next tick.
            Timer3_Tick(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace

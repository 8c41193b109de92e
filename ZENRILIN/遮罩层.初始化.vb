Namespace ZENRILIN

    Partial Public Class 遮罩层

        ''' <summary>遮罩放在 DrawMask 算出的位置上；鼠标点击、关闭、显隐和销毁交给 遮罩层.vb 中的处理程序</summary>
        Public Sub New()
            InitializeComponent()
            ' Manual placement keeps the Location set in code; otherwise the form's start position
            ' setting could move the mask away from the spot DrawMask computes.
            StartPosition = FormStartPosition.Manual
            AddHandler MouseClick, AddressOf MaskMouseClick
            AddHandler FormClosing, AddressOf MaskClosing
            AddHandler VisibleChanged, AddressOf MaskVisibleChanged
            AddHandler Disposed, AddressOf MaskDisposed
        End Sub

        ''' <summary>控件当前外观的图像 (遮罩上留给该控件的空洞里显示它)</summary>
        Private Shared Function CaptureControl(控件 As Control) As Bitmap
            ' A Bitmap cannot have zero width or height, so a control of zero size still yields a
            ' 1×1 image.
            Dim 图 As New Bitmap(Math.Max(1, 控件.Width), Math.Max(1, 控件.Height))
            控件.DrawToBitmap(图, New Rectangle(0, 0, 图.Width, 图.Height))
            ' The caller owns the returned bitmap and must dispose it.
            Return 图
        End Function

    End Class

End Namespace

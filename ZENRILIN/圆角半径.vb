' The corner radii MainForm's designer sets on CALNONOR and DS容器 (圆角.TopLeft …), a type no file declares.
Namespace ZENRILIN
    Public Class 圆角半径
        Public TopLeft, TopRight, BottomLeft, BottomRight As Integer
    End Class
End Namespace

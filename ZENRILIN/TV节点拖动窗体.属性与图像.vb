Imports System.Drawing.Drawing2D

Namespace ZENRILIN

    ''' <summary>
    ''' The drag picture of TV节点拖放 (TV节点拖放.vb): the settings the binder hands on as properties, and the
    ''' two pictures CreateDragImage (TV节点拖动窗体.vb) composes: a rounded highlight and the shadowed copy.
    ''' </summary>
    Partial Friend Class TV节点拖动窗体

        ''' <summary>鼠标下的节点：设置时更新拖放位置的指示线</summary>
        Public WriteOnly Property 拖入的节点 As TreeNode
            Set(value As TreeNode)
                UpdateDropIndicator(value)
            End Set
        End Property

        ''' <summary>可拖入的节点级别</summary>
        Public Property 允许被拖放节点级别 As UInt32()
            Get
                Return GetDropTargetIds()
            End Get
            Set(value As UInt32())
                SetDropTargetIds(value)
            End Set
        End Property

        ''' <summary>可拖动的节点级别</summary>
        Public Property 允许拖放到节点级别 As UInt32()
            Get
                Return GetDragSourceIds()
            End Get
            Set(value As UInt32())
                SetDragSourceIds(value)
            End Set
        End Property

        ''' <summary>被拖动的节点：设置时截取它的图像并显示拖动窗体</summary>
        Public WriteOnly Property 被拖动的节点 As TreeNode
            Set(value As TreeNode)
                CreateDragImage(value)
            End Set
        End Property

        ''' <summary>圆角为 半径 的矩形，以 填充色 填满，边框色 不为 Color.Empty 时描一像素边</summary>
        Private Shared Function Combination_highlight(尺寸 As Size, 半径 As Integer, 边框色 As Color, 填充色 As Color) As Bitmap
            ' Bitmap throws on a zero width or height, so each side is raised to at least 1, and
            ' an empty Size gives a 1×1 picture.
            Dim 图 As New Bitmap(Math.Max(1, 尺寸.Width), Math.Max(1, 尺寸.Height))
            Using g = Graphics.FromImage(图), 路径 As New GraphicsPath
                g.SmoothingMode = SmoothingMode.AntiAlias
                ' The corner diameter is twice 半径, capped so two arcs fit in the smaller side and
                ' kept at least 1 for AddArc; for example, 40×20 with 半径 15 gives Min(30, 19) =
                ' 19.
                Dim d = Math.Max(1, Math.Min(半径 * 2, Math.Min(图.Width, 图.Height) - 1))
                ' The rectangle is one pixel smaller than the bitmap, so the border drawn along
                ' Right and Bottom still lands on visible pixels.
                Dim r As New Rectangle(0, 0, 图.Width - 1, 图.Height - 1)
                路径.AddArc(r.X, r.Y, d, d, 180, 90)
                路径.AddArc(r.Right - d, r.Y, d, d, 270, 90)
                路径.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
                路径.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
                路径.CloseFigure()
                ' Filling first lets the border line sit on top of the fill's edge.
                Using 画刷 As New SolidBrush(填充色)
                    g.FillPath(画刷, 路径)
                End Using
                ' Color equality also compares the name, so Color.Transparent is not Color.Empty
                ' and still gets a transparent pen.
                If 边框色 <> Color.Empty Then
                    Using 画笔 As New Pen(边框色)
                        g.DrawPath(画笔, 路径)
                    End Using
                End If
            End Using
            ' The caller owns the returned bitmap and must dispose it.
            Return 图
        End Function

        ''' <summary>阴影图在下、图像在上合成的新图 (两者同尺寸，阴影的透明部分保持透明)</summary>
        Private Shared Function ShadowWithTransparentBackground(图像 As Bitmap, 阴影 As Bitmap) As Bitmap
            ' The result takes 图像's size, 阴影 is stretched to fit it, and a new bitmap starts fully
            ' transparent.
            Dim 图 As New Bitmap(图像.Width, 图像.Height)
            Using g = Graphics.FromImage(图)
                ' The shadow is drawn first, so 图像 covers it and the shadow shows only where 图像 is
                ' transparent.
                g.DrawImage(阴影, New Rectangle(0, 0, 图.Width, 图.Height))
                g.DrawImage(图像, New Rectangle(0, 0, 图.Width, 图.Height))
            End Using
            Return 图
        End Function

    End Class

End Namespace

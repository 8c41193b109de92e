' Shows a small overlay form that marks where a dragged TreeView node will drop: DrawDropLine
' draws a bitmap as wide as the node, shows the form unless it is closing, and moves it to the
' node's bottom edge in screen coordinates.
Imports System.Windows.Forms
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Friend Class TV节点拖动线条窗体
    Private _linebmp As Bitmap
    Private _关闭中 As Boolean


    Public Sub New()
        _linebmp = 空值
        _关闭中 = False
        InitializeComponent()
    End Sub

    Public Sub DrawDropLine(node As TreeNode)
        Dim p As New Point
        ' X is 0 and Y is two pixels above the node's bottom, both in the TreeView's client
        ' coordinates.
        p = New Point(0, node.Bounds.Bottom - 2)

        ' The previous bitmap is disposed so repeated calls during a drag don't pile up bitmaps.
        _linebmp?.Dispose()
        _linebmp = New Bitmap(node.Bounds.Width, 6)
        Using g As Graphics = Graphics.FromImage(_linebmp)
            Using pen As New Pen(Color.White, 2)
                ' Ticks at both ends plus a line at y=3; for width 120 the ticks fall at x=1 and
                ' x=119.
                g.DrawLine(pen, New Point(1, 0), New Point(1, _linebmp.Height))
                g.DrawLine(pen, New Point(_linebmp.Width - 1, 0), New Point(_linebmp.Width - 1, _linebmp.Height))
                g.DrawLine(pen, New Point(0, 3), New Point(_linebmp.Width, 3))
            End Using
        End Using

        ' FormClosing sets this flag, so the form is not shown again once closing has begun.
        If Not _关闭中 Then
            Me.Show()
            TopMost = True
            Visible = True
        End If

        Me.Size = New Size(_linebmp.Width, _linebmp.Height)
        Application.DoEvents()
        神扩展.神扩展.透明窗体样式显示图像(Me, _linebmp, 255)
        Me.Location = node.TreeView.PointToScreen(p)
    End Sub


    Private Sub TV节点拖动线条窗体_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        神扩展.神扩展.透明窗体样式显示图像(Me, _linebmp, 255)
        TopMost = True
        _关闭中 = True
    End Sub

    ''' <summary>
    ''' Returning True keeps focus on the tree while the overlay appears.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property
End Class
End Namespace

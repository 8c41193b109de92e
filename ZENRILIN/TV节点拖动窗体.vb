' Shows a floating picture of a dragged TreeView node that follows the mouse, and a second line
' form that marks where the node can be dropped. CreateDragImage first records the dragged node
' and builds the picture from a screen capture of the node. It then starts a background loop that
' keeps the form centred on the cursor until the left button is released. While that runs, the
' caller passes each hovered node to UpdateDropIndicator, which checks the node's Level against
' the drop-target list. Disposal sets isClaps so the loop stops.
Namespace ZENRILIN
    Partial Class TV节点拖动窗体

        Private ReadOnly m_FilterControlForm As TV节点拖动线条窗体 = New TV节点拖动线条窗体
        Private isClaps As Boolean = False
        ''' <summary>
        ''' Holds the node passed to CreateDragImage so that UpdateDropIndicator can refuse to mark
        ''' the dragged node itself.
        ''' </summary>
        Private CheckAutoCompleteCache As TreeNode = CType(神扩展.神扩展.空值, TreeNode)
        Dim bokeUintNode As UInt32()
        Dim yeahUintNode As UInt32()

        Public Sub New()
            ' By default only level 0 is a drag source and the drop-target list is empty, so
            ' UpdateDropIndicator hides the line until SetDropTargetIds is called.
            SetDragSourceIds(New UInt32(0) {})
            SetDropTargetIds(New UInt32() {})
            InitializeComponent()
        End Sub


        ''' <summary>
        ''' TV节点拖放时   可拖入的范围
        ''' </summary>
        Public Function GetDropTargetIds() As UInt32()
            Return bokeUintNode
        End Function

        Public Sub SetDropTargetIds(value As UInt32())
            bokeUintNode = value
        End Sub

        ''' <summary>
        ''' TV节点拖放时   可拖动的范围
        ''' </summary>
        Public Function GetDragSourceIds() As UInt32()
            Return yeahUintNode
        End Function

        Public Sub SetDragSourceIds(value As UInt32())
            yeahUintNode = value
        End Sub


        Public Sub UpdateDropIndicator(获取当前获取高亮范围的TV节点 As TreeNode)

            If 获取当前获取高亮范围的TV节点 Is Nothing Then
                m_FilterControlForm.Hide()
                Return
            End If


            ' A node is accepted only when its depth is in the list. For example, with targets {1,
            ' 2}, a child of a root node (Level 1) passes, while a root node (Level 0) hides the
            ' line.
            If Not Me.GetDropTargetIds().Contains(CUInt(获取当前获取高亮范围的TV节点.Level)) Then
                m_FilterControlForm.Hide()
                Return
            End If


            If 获取当前获取高亮范围的TV节点.Equals(CheckAutoCompleteCache) Then
                m_FilterControlForm.Hide()
                Return
            End If

            m_FilterControlForm.Show()
            m_FilterControlForm.DrawDropLine(获取当前获取高亮范围的TV节点)

        End Sub

        Public Sub CreateDragImage(拖动的TV节点 As TreeNode)
            Dim 正在鼠标拖动中鼠标在窗体上的位置 As Point
            Dim 宽度Programmatically As Integer
            Dim tv节点截图 As Bitmap
            Dim 拖动图标 As Bitmap

            If 拖动的TV节点 Is Nothing Then Return

            ' Must be set before any UpdateDropIndicator call, or hovering over the dragged node
            ' would draw a drop line on it.
            CheckAutoCompleteCache = 拖动的TV节点

            正在鼠标拖动中鼠标在窗体上的位置 = 拖动的TV节点.TreeView.PointToScreen(拖动的TV节点.Bounds.Location)

            宽度Programmatically = 拖动的TV节点.Bounds.Width

            ' Widens the capture leftward to include the node's icon. With 16-pixel images, a node
            ' at x=100 and 60 wide is captured from x=74 with width 91.
            If 拖动的TV节点.ImageKey <> "" OrElse 拖动的TV节点.ImageIndex <> -1 Then
                正在鼠标拖动中鼠标在窗体上的位置 = Point.Subtract(正在鼠标拖动中鼠标在窗体上的位置, New Size(New Point(拖动的TV节点.TreeView.ImageList.ImageSize.Width + 10, 0)))
                宽度Programmatically = 宽度Programmatically + (拖动的TV节点.TreeView.ImageList.ImageSize.Width + 15)
            End If

            tv节点截图 = New Bitmap(宽度Programmatically, 拖动的TV节点.Bounds.Height)

            Using G_CameraApi As Graphics = Graphics.FromImage(tv节点截图)
                G_CameraApi.CopyFromScreen(正在鼠标拖动中鼠标在窗体上的位置, New Point(0, 0), New Size(宽度Programmatically, 拖动的TV节点.Bounds.Height))

                ' Darkens the captured pixels with black at alpha 100 to mark the picture as the
                ' dragged item.
                Dim 合成选中值背景图 As Bitmap = Combination_highlight(tv节点截图.Size, 8, Color.Empty, Color.FromArgb(100, 0, 0, 0))
                神扩展.神扩展.绘制图像(G_CameraApi, 合成选中值背景图, True, 1.0F, False)
            End Using

            拖动图标 = New Bitmap(My.Resources.TV节点拖动阴影)
            拖动图标 = New Bitmap(拖动图标, tv节点截图.Size)
            tv节点截图 = ShadowWithTransparentBackground(tv节点截图, 拖动图标)
            拖动图标.Dispose()

            Me.Show()
            神扩展.神扩展.透明窗体样式显示图像(Me, tv节点截图, 255)
            Me.Size = tv节点截图.Size
            Me.Location = 正在鼠标拖动中鼠标在窗体上的位置
            Me.TopMost = True
            Me.Visible = True
            拖动的TV节点.TreeView.Focus()
            ' Lets the form paint before the polling loop starts moving it.
            Application.DoEvents()

            ' The loop runs off the UI thread, so every change to the form goes through Invoke.
            Task.Run(Sub()
                         Do Until isClaps
                             神扩展.神扩展.延时(10, False)
                             '鼠标窗体拖动中
                             Me.Invoke(New Action(Sub() Me.Location = Point.Subtract(MousePosition, New Size(New Point(CInt(Me.Width / 2), CInt(Me.Height / 2))))))
                             ' Polling Control.MouseButtons catches a release anywhere on screen,
                             ' not only over this form.
                             If Control.MouseButtons <> Windows.Forms.MouseButtons.Left Then
                                 '松开鼠标左键了
                                 Me.Invoke(New Action(Sub()
                                                          m_FilterControlForm.Hide()
                                                          Me.Hide()
                                                      End Sub))
                                 Exit Do
                             End If
                         Loop
                     End Sub)

        End Sub

        Public Sub EndDrag()
            m_FilterControlForm.Hide()
            Me.Hide()
        End Sub

        ''' <summary>
        ''' Keeps focus on the TreeView while the picture is shown.
        ''' </summary>
        Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
            Get
                Return True
            End Get
        End Property

        Private Sub 关闭鼠标拖动窗体(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        End Sub

        Private Sub 鼠标拖动窗体_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        End Sub

        Private Sub 鼠标拖动窗体_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
            ' Ends the polling loop in CreateDragImage.
            isClaps = True

            m_FilterControlForm.Hide()
        End Sub
    End Class
End Namespace

' Adds mouse-driven node drag-and-drop to a WinForms TreeView. MouseDown records the node and
' point under the cursor. MouseMove starts a drag once the pointer has moved 5 pixels, and creates
' a TV节点拖动窗体 that is given the dragged node and both level lists. MouseUp hit-tests the drop
' point, raises 节点拖放完毕 and then moves a clone of the dragged node under the target. The three
' handlers share the dragged node, the hovered node, the press point and the 结束TV拖动 flag, so a
' MouseDown must come before the other two.
Imports System.Windows.Forms
Imports System.Drawing

Namespace ZENRILIN
Public Class TV节点拖放

    Public 绑定的TV As TreeView
    ''' <summary>
    ''' Handlers receive MoveNode, ExpandTarget and SelectTarget as True and can set them to False
    ''' by reference to cancel the move, the expansion or the selection.
    ''' </summary>
    Public Event 节点拖放完毕(Sender As Object, OriginalNode As TreeNode, TargetNode As TreeNode, ByRef MoveNode As Boolean, ByRef ExpandTarget As Boolean, ByRef SelectTarget As Boolean)
    ''' <summary>
    ''' Set to True once mouse move has started a drag; mouse up only acts while it is True and
    ''' resets it first.
    ''' </summary>
    Private 结束TV拖动 As Boolean
    ''' <summary>
    ''' 只允许节点处于指定级别时才可被拖起，若不定级别则设置为空
    ''' </summary>
    Public Property 允许拖放到节点级别 As UInteger()
    ''' <summary>
    ''' 只允许这个节点处于指定级别才可拖到,否则不允许修改
    ''' </summary>
    Public Property 允许被拖放节点级别 As UInteger()
    ''' <summary>
    ''' 拖动节点时是否自动展开鼠标经过的节点
    ''' </summary>
    Public Property 拖放时自动展开鼠标经过的节点 As Boolean

    ''' <summary>
    ''' Binding a different TreeView first detaches the three mouse handlers from the old one, so
    ''' one object never serves two views; binding the same view again adds no second set of
    ''' handlers.
    ''' </summary>
    Sub 绑定TV(TV As TreeView)
        If TV Is Nothing Then Exit Sub
        Me.绑定的TV = TV
        If Me.TV节点 IsNot Nothing AndAlso Me.TV节点.Equals(TV) = False Then
            RemoveHandler Me.TV节点.MouseUp, AddressOf 松开鼠标完成节点拖放
            RemoveHandler Me.TV节点.MouseMove, AddressOf 开始拖动节点鼠标移动时绘制窗体等
            RemoveHandler Me.TV节点.MouseDown, AddressOf 获取鼠标按下时的位置
            Me.TV节点 = TV
            AddHandler Me.TV节点.MouseUp, AddressOf 松开鼠标完成节点拖放
            AddHandler Me.TV节点.MouseMove, AddressOf 开始拖动节点鼠标移动时绘制窗体等
            AddHandler Me.TV节点.MouseDown, AddressOf 获取鼠标按下时的位置
        ElseIf Me.TV节点 Is Nothing Then
            Me.TV节点 = TV
            AddHandler Me.TV节点.MouseUp, AddressOf 松开鼠标完成节点拖放
            AddHandler Me.TV节点.MouseMove, AddressOf 开始拖动节点鼠标移动时绘制窗体等
            AddHandler Me.TV节点.MouseDown, AddressOf 获取鼠标按下时的位置
        End If
    End Sub
    Private TV节点 As TreeView
    Private 拖动窗体 As TV节点拖动窗体
    Private 被拖动的节点 As TreeNode
    Private 拖入的节点 As TreeNode
    Private 鼠标按下的位置 As Point
    Private Sub 开始拖动节点鼠标移动时绘制窗体等(b As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        '鼠标左键按下后需要移动一段距离才开始拖动
        If Math.Abs(e.Location.Y - 鼠标按下的位置.Y) >= 5 OrElse Math.Abs(e.Location.X - 鼠标按下的位置.X) >= 5 Then
        Else
            Exit Sub
        End If
        If 被拖动的节点 Is Nothing Then Exit Sub
        Dim 鼠标新位置 = CType(b, TreeView).HitTest(e.Location)
        If 鼠标新位置.Node IsNot Nothing Then
            If 神扩展.神扩展.不是(拖入的节点, 鼠标新位置.Node) Then
                '是否存在拖动窗体
                If 神扩展.神扩展.存在(拖动窗体) Then
                    拖入的节点 = 鼠标新位置.Node
                    If Me.拖放时自动展开鼠标经过的节点 Then
                        拖入的节点.Expand()
                    End If
                    拖动窗体.拖入的节点 = 拖入的节点
                End If
            End If
        End If
        '只允许指定级别的节点可拖动
        If 允许拖放到节点级别 IsNot Nothing AndAlso 允许拖放到节点级别.Contains(CUInt(被拖动的节点.Level)) = False Then Exit Sub
        结束TV拖动 = True
        If 神扩展.神扩展.不存在(拖动窗体) = False Then Exit Sub
        If 被拖动的节点 Is Nothing Then Exit Sub
        拖动窗体 = New TV节点拖动窗体
        拖动窗体.允许被拖放节点级别 = Me.允许被拖放节点级别
        拖动窗体.允许拖放到节点级别 = Me.允许拖放到节点级别
        拖动窗体.被拖动的节点 = 被拖动的节点
    End Sub
    Private Sub 松开鼠标完成节点拖放(b As Object, e As MouseEventArgs)
        If 结束TV拖动 Then
        Else
            '没有在拖动节点
            Exit Sub
        End If
        结束TV拖动 = False
        拖动窗体?.Close()
        拖动窗体 = CType(神扩展.神扩展.空值, TV节点拖动窗体)
        If 被拖动的节点 Is Nothing Then Exit Sub
        Try
            If TV节点 IsNot Nothing Then
                Dim 鼠标新位置 = TV节点.HitTest(e.Location)
                If 鼠标新位置.Node Is Nothing Then Exit Sub
                ' The target node's Level must appear in this list unless the list is Nothing.
                If 允许被拖放节点级别 Is Nothing OrElse 允许被拖放节点级别.Contains(CUInt(鼠标新位置.Node.Level)) Then
                Else
                    '此节点不可被拖放
                    Exit Sub
                End If
                Dim 移动 As Boolean = True
                Dim 展开 As Boolean = True
                Dim 选中 As Boolean = True
                RaiseEvent 节点拖放完毕(TV节点, 被拖动的节点, 鼠标新位置.Node, 移动, 展开, 选中)
                Dim 上级 As TreeNode = 鼠标新位置.Node
                ' Walks from the target up through its parents and cancels the move if the dragged
                ' node is found. For example, dragging A onto its grandchild C finds A two steps
                ' up, since dropping a node into its own subtree is impossible.
                Do While 移动 AndAlso 上级 IsNot Nothing
                    If 上级 Is 被拖动的节点 Then 移动 = False
                    上级 = 上级.Parent
                Loop
                If 移动 Then
                    ' The clone, which carries the subtree, is added as the target's last child
                    ' before the original is removed.
                    Dim 复制 = CType(被拖动的节点.Clone, TreeNode)
                    鼠标新位置.Node.Nodes.Add(复制)
                    被拖动的节点.Remove()
                End If
                If 展开 Then
                    鼠标新位置.Node.Expand()
                End If
                If 选中 Then
                    TV节点.SelectedNode = 鼠标新位置.Node
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only a left-button press records state; pressing on empty space stores Nothing, which stops
    ''' any later drag.
    ''' </summary>
    Private Sub 获取鼠标按下时的位置(b As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim 鼠标位置 = CType(b, TreeView).HitTest(e.Location)
        '记录要拖起的节点
        被拖动的节点 = 鼠标位置.Node
        Me.鼠标按下的位置 = e.Location
    End Sub


End Class

End Namespace

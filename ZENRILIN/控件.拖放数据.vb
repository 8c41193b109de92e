' Helpers for drag-and-drop and control creation: a control can be rendered into a bitmap, enum
' choices are mapped to data format names and DragDropEffects, and a see-through DragWindow
' showing an image is opened and later closed through one shared field. Controls can also be
' created from a type name resolved against another type's assembly, and TreeView nodes can be
' added from separator-joined paths or exported as strings. Most routines catch every exception
' and return Nothing or do nothing instead of throwing.
Namespace ZENRILIN
Partial Public Class 控件

#Region " 控件 拖放数据获取工具 "
    ''' <summary>
    ''' Draws the control at its current size into a new bitmap; a non-Control argument or a zero
    ''' width or height makes the cast or Bitmap constructor throw, so Nothing is returned.
    ''' </summary>
    Private Shared Function LoadBitmap(ByVal 控件对象 As Object) As Bitmap
        Try
            Dim objBitmap As New Bitmap(CType(控件对象, Control).Width, CType(控件对象, Control).Height)
            CType(控件对象, Control).DrawToBitmap(objBitmap, _
                New System.Drawing.Rectangle(0, _
                0, _
                CType(控件对象, Control).Width, _
                CType(控件对象, Control).Height))
            Return objBitmap
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Maps the enum to a data format name for use with drag-and-drop data objects; a value with no
    ''' Case keeps the initial value.
    ''' </summary>
    Private Shared Function GetDropFormat(ByVal 拖放类型 As 拖放文件类型) As String
        Dim 返回拖放类型 As String = ""
        Select Case 拖放类型
            Case 拖放文件类型.图像Bitmap
                返回拖放类型 = "System.Drawing.Bitmap"
            Case 拖放文件类型.文件FileDrop
                返回拖放类型 = "FileDrop"
            Case 拖放文件类型.序列化对象Object
                返回拖放类型 = "Object"
            Case 拖放文件类型.音频Wave
                返回拖放类型 = "WaveAudio"
            Case 拖放文件类型.纯文本Text
                返回拖放类型 = "Text"
            Case 拖放文件类型.富文本Rtf
                返回拖放类型 = "Rich Text Format"
            Case 拖放文件类型.网页Html
                返回拖放类型 = "HTML Format"
            Case 拖放文件类型.图元Emf
                返回拖放类型 = "EnhancedMetafile"
        End Select
        Return 返回拖放类型
    End Function
    ''' <summary>
    ''' Any value other than copy, link or move, including unlisted ones, falls to
    ''' DragDropEffects.All.
    ''' </summary>
    Private Shared Function ToDragEffect(ByVal 效果 As 拖放样式) As DragDropEffects
        Dim 返回效果 As DragDropEffects
        Select Case 效果
            Case 拖放样式.复制
                返回效果 = DragDropEffects.Copy
            Case 拖放样式.链接
                返回效果 = DragDropEffects.Link
            Case 拖放样式.移动
                返回效果 = DragDropEffects.Move
            Case Else
                返回效果 = DragDropEffects.All  '支持任何事情
        End Select
        Return 返回效果
    End Function
#End Region

#Region " 显示拖放数据 "
    ''' <summary>
    ''' Holds the single open drag window: ShowDragWindow assigns it and CloseDragWindow closes and
    ''' clears it, so the two are meant to be called in pairs.
    ''' </summary>
    Private Shared 托放窗体 As DragWindow
    ''' <summary>
    ''' 窗体显示拖放数据
    ''' </summary>
    Private Shared Sub ShowDragWindow(ByVal 图片 As Object, ByVal 透明度 As Single, ByVal X As Integer, ByVal Y As Integer)
        ' If the window could not be created, the helper returns Nothing, and setting DragOffset
        ' then throws; the empty Catch swallows that.
        Try
            托放窗体 = CType(获取拖放数据的窗体(CType(图片, Bitmap), 透明度), DragWindow)
            托放窗体.DragOffset = New Point(X, Y)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 关闭窗体
    ''' </summary>
    Private Shared Sub CloseDragWindow()
        If 托放窗体 IsNot Nothing Then
            Try
                托放窗体.Close()
                If 托放窗体 IsNot Nothing Then
                    托放窗体 = Nothing
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Shared Function 获取拖放数据的窗体(ByVal 图片 As Object, ByVal 透明度 As Single) As Form
        Try
            ' Form.Opacity runs from 0 to 1, so 透明度 should be in that range.
            Dim r As New DragWindow With {.Opacity = 透明度}
            r.设置图片(CType(图片, Image))
            ' Show is non-modal, so the caller continues while the window stays open.
            r.Show()
            Return r
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region " 创建一个控件 "
    Public Shared Function 创建一个控件(Of T)(ByVal 控件库中其中一个控件类型 As Type, ByVal 控件类型名称 As String) As T
        Try
            Dim ff As String = 控件库中其中一个控件类型.AssemblyQualifiedName
            ff = ff.Substring(ff.IndexOf(""))
            ' Type.GetType returns Nothing for an unknown name, which makes CreateInstance throw;
            ' the Catch turns that into Nothing, the default of T.
            Return CType(Activator.CreateInstance(Type.GetType("" & 控件类型名称 & ff)), T)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Shared Function 创建一个控件(ByVal 控件库中其中一个控件类型 As Type, ByVal 控件类型名称 As String) As Control
        Try
            Dim ff As String = 控件库中其中一个控件类型.AssemblyQualifiedName
            ff = ff.Substring(ff.IndexOf(""))
            Return CType(Activator.CreateInstance(Type.GetType("" & 控件类型名称 & ff)), Control)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region " TreeView控件 "
    Partial Public Class TreeView控件
        ''' <summary>
        ''' Walks the path one segment at a time, reusing an existing node where FindMatchingNode
        ''' finds one and adding a new one where it does not. For example, with separator "\" and
        ''' path "A\B\C", it finds or adds root A, then B under A, then C under B, and returns C.
        ''' </summary>
        Public Shared Function 添加路径节点到TreeView(ByVal T As TreeView, ByVal 节点路径 As String) As TreeNode
            Try
                ' CChar keeps only the first character of PathSeparator, so a longer separator
                ' splits on its first character.
                Dim 节点文本数组 As String() = 节点路径.Split(CChar(T.PathSeparator))
                Dim 当前节点 As TreeNode = FindLastMatchingNode(T, 节点文本数组(0))
                If 当前节点 Is Nothing Then  '根节点不存在
                    Dim 根节点 As New TreeNode(节点文本数组(0))
                    T.Nodes.Add(根节点)
                    当前节点 = 根节点
                End If
                For i As Integer = 1 To 节点文本数组.Length - 1
                    If 当前节点 IsNot Nothing Then
                        Dim 已有节点 As TreeNode = FindMatchingNode(当前节点, 节点文本数组(i))
                        If 已有节点 Is Nothing Then
                            Dim 子节点 As New TreeNode(节点文本数组(i))
                            当前节点.Nodes.Add(子节点)
                            当前节点 = 子节点
                        Else
                            当前节点 = 已有节点
                        End If
                    Else
                        Dim 新节点 As New TreeNode(节点文本数组(i))
                        T.Nodes.Add(新节点)
                        当前节点 = 新节点
                    End If
                Next

                Return 当前节点
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Public Shared Function 导出TreeView节点(ByVal T As TreeView) As String()
            Try
                Dim al As New List(Of String)
                ' GetNodesFromNode adds each top-level node's strings to the shared list in tree
                ' order.
                For Each aviatrix As TreeNode In T.Nodes
                    GetNodesFromNode(aviatrix, al)
                Next
                Return al.ToArray
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class
#End Region
End Class
End Namespace

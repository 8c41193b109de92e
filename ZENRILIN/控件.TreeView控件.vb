Namespace ZENRILIN
Partial Public Class 控件

    ''' <summary>
    ''' The node helpers TreeView控件 calls (TreeView控件.vb, 控件.拖放数据.vb): find by full path, add folders as
    ''' path nodes, clear a folder node's children, list all paths.
    ''' </summary>
    Partial Public Class TreeView控件

        ''' <summary>全路径 (不分大小写、去首尾空白) 为 路径 的节点，先查根节点再深入；无则 Nothing</summary>
        Private Shared Function FindNodeByPath(Tv As TreeView, 路径 As String) As TreeNode
            For Each 根 As TreeNode In Tv.Nodes
                If 根.FullPath.Trim.ToLower = 路径.Trim.ToLower Then Return 根
                Dim 结果 = FindNodeByName(根, 路径)
                If 结果 IsNot Nothing Then Return 结果
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 每个文件夹路径按 PathSeparator 分段加成节点 (已有的段沿用)；有子文件夹的节点先挂一个空的占位子节点，
        ''' 使它可以展开，展开时 (OnNodeBeforeExpand) 占位节点被清除并换成子文件夹
        ''' </summary>
        Private Shared Sub AddDirectoryNodes(T As TreeView, 文件夹列表 As IEnumerable(Of String))
            For Each 文件夹 In 文件夹列表
                Dim 节点 = 添加路径节点到TreeView(T, 文件夹)
                If 节点 IsNot Nothing AndAlso 节点.Nodes.Count = 0 AndAlso IO.Directory.EnumerateDirectories(文件夹).Any() Then 节点.Nodes.Add("")
            Next
        End Sub

        ''' <summary>清空 文件夹 的上一级文件夹所对应节点的子节点</summary>
        Private Shared Sub ClearParentNodeChildren(T As TreeView, 文件夹 As String)
            清除指定路径节点的子节点(T, IO.Path.GetDirectoryName(文件夹))
        End Sub

        ''' <summary>把 节点 及其所有子孙节点的全路径依次加入 列表</summary>
        Private Shared Sub GetNodesFromNode(节点 As TreeNode, 列表 As List(Of String))
            列表.Add(节点.FullPath)
            For Each 子节点 As TreeNode In 节点.Nodes
                GetNodesFromNode(子节点, 列表)
            Next
        End Sub

    End Class

End Class
End Namespace

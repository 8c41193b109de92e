' Searches TreeView nodes by full path or by exact text, and mirrors a folder's subdirectories
' into a tree. The search helpers return Nothing when nothing matches or when anything throws.
' Binding clears the tree, adds the path's top-level folders and can hook AfterExpand, so that
' expanding a node lists the subfolders named by its FullPath; unbinding clears the tree and
' unhooks the handler. Each public method swallows exceptions.
Namespace ZENRILIN
Partial Public Class 控件

    Partial Public Class TreeView控件

        ''' <summary>
        ''' Searches depth-first, testing each child before its own subtree. FullPath and the target
        ''' are both trimmed and lowercased before comparing, so " Root\A " matches a node whose
        ''' FullPath is "root\a".
        ''' </summary>
        Private Shared Function FindNodeByName(ByVal parentNode As Object, ByVal nodePath As Object) As System.Windows.Forms.TreeNode
            Try
                For Each childNode As System.Windows.Forms.TreeNode In CType(parentNode, System.Windows.Forms.TreeNode).Nodes
                    If childNode.FullPath.Trim.ToLower = CStr(nodePath).Trim.ToLower Then
                        Return childNode
                    End If
                    If childNode.Nodes.Count <> 0 Then
                        Dim foundNode As System.Windows.Forms.TreeNode = FindNodeByName(childNode, CStr(nodePath))
                        If foundNode IsNot Nothing Then
                            Return foundNode
                        End If
                    End If
                Next
                Return Nothing
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Clears the children of the node that FindNodeByPath returns for 路径; a Nothing result or
        ''' any exception makes this do nothing.
        ''' </summary>
        Public Shared Sub 清除指定路径节点的子节点(ByVal Tv As System.Windows.Forms.TreeView, ByVal 路径 As String)
            Try
                Dim targetNode As System.Windows.Forms.TreeNode = FindNodeByPath(Tv, 路径)
                If targetNode IsNot Nothing Then
                    targetNode.Nodes.Clear()
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Checks only the direct children of parentNode and returns the first whose Text equals
        ''' nodeText exactly, with case counting.
        ''' </summary>
        Private Shared Function FindMatchingNode(ByVal parentNode As Object, ByVal nodeText As Object) As System.Windows.Forms.TreeNode
            Try
                For Each childNode As System.Windows.Forms.TreeNode In CType(parentNode, System.Windows.Forms.TreeNode).Nodes
                    If childNode.Text = CStr(nodeText) Then
                        Return childNode
                    End If
                Next
                Return Nothing
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Scans only the tree's root nodes and returns the first, not the last, whose Text equals
        ''' nodeText exactly.
        ''' </summary>
        Private Shared Function FindLastMatchingNode(ByVal treeView As Object, ByVal nodeText As Object) As System.Windows.Forms.TreeNode
            Try
                For Each rootNode As System.Windows.Forms.TreeNode In CType(treeView, System.Windows.Forms.TreeView).Nodes
                    If rootNode.Text = CStr(nodeText) Then
                        Return rootNode
                    End If
                Next
                Return Nothing
            Catch
                Return Nothing
            End Try
        End Function

        Public Shared Sub 将节点绑定到文件系统(ByVal T As System.Windows.Forms.TreeView, ByVal 文件夹路径 As String, _
                                          ByVal 点击节点时加载子文件列表 As Boolean)
            Try
                Dim directories As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
                T.Nodes.Clear()
                If Len(文件夹路径) <> 0 Then
                    directories = My.Computer.FileSystem.GetDirectories(文件夹路径, FileIO.SearchOption.SearchTopLevelOnly, New String() {})
                    AddDirectoryNodes(T, directories)
                    If 点击节点时加载子文件列表 Then
                        ' Removing the handler before adding it keeps repeated binds from
                        ' attaching it twice, which would make it run twice on each expand.
                        RemoveHandler T.AfterExpand, AddressOf OnNodeBeforeExpand
                        AddHandler T.AfterExpand, AddressOf OnNodeBeforeExpand
                    End If
                End If
            Catch
            End Try
        End Sub

        Public Shared Sub 解除节点与文件系统的绑定关系(ByVal T As System.Windows.Forms.TreeView)
            Try
                T.Nodes.Clear()
                RemoveHandler T.AfterExpand, AddressOf OnNodeBeforeExpand
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Runs after a node expands and reads its FullPath as a folder path, then lists that
        ''' folder's top-level subfolders. The first subfolder goes to ClearParentNodeChildren
        ''' before all of them go to AddDirectoryNodes. If the folder has no subfolders, Item(0)
        ''' throws and the catch ends the handler with nothing added.
        ''' </summary>
        Private Shared Sub OnNodeBeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
            Try
                Dim directories As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(e.Node.FullPath & _
                        "", FileIO.SearchOption.SearchTopLevelOnly, New String() {})
                ClearParentNodeChildren(DirectCast(sender, System.Windows.Forms.TreeView), directories.Item(0))
                AddDirectoryNodes(DirectCast(sender, System.Windows.Forms.TreeView), directories)
            Catch
            End Try
        End Sub

    End Class

End Class
End Namespace

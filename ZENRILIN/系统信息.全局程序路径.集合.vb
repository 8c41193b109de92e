' Implements ICollection over a list of 程序路径 entries that is filled lazily: each member first
' calls Load when _isLoaded is False, then works on _entries. Adding and removing also persist the
' change through the entry's own Save and 删除 methods. Clear only empties the in-memory list.
Imports Microsoft.Win32
Imports System.IO.Compression


Namespace ZENRILIN
Partial Public Class 系统信息
    Partial Public NotInheritable Class 全局程序路径
        Implements ICollection(Of 程序路径)


        ''' <summary>
        ''' 添加对象到集合
        ''' </summary>
        ''' <param name="Item">需要添加的对象</param>
        Friend Sub 添加(ByVal Item As 程序路径) Implements ICollection(Of 程序路径).Add
            ' This member is Friend, so code outside the assembly can add only through the
            ' ICollection(Of 程序路径).Add interface call.
            If _isLoaded = False Then
                Load()
            End If
            Item.Save()
            ' Persisted before the in-memory add, so if Save throws, the list is unchanged.
            _entries.Add(Item)
        End Sub
        ''' <summary>
        ''' 清空集合
        ''' </summary>
        Public Sub Clear() Implements ICollection(Of 程序路径).Clear
            If _isLoaded = False Then
                Load()
            End If
            ' Unlike Remove, this empties only the in-memory list; 删除 is not called.
            _entries.Clear()
        End Sub
        ''' <summary>
        ''' 将集合中的元素复制到一个指定的数组里
        ''' </summary>
        ''' <param name="array">需要复制到的数组</param>
        ''' <param name="arrayIndex">起始索引</param>
        Public Sub CopyTo(array() As 程序路径, arrayIndex As Integer) Implements ICollection(Of 程序路径).CopyTo
            If _isLoaded = False Then
                Load()
            End If
            _entries.CopyTo(array, arrayIndex)
        End Sub
        ''' <summary>
        ''' 确定是否包含指定程序路径
        ''' </summary>
        ''' <param name="Item">指定程序路径</param>
        ''' <returns>确定指示</returns>
        Public Function Contains(Item As 程序路径) As Boolean Implements ICollection(Of 程序路径).Contains
            If _isLoaded = False Then
                Load()
            End If
            ' This uses the list's own equality for 程序路径, not the 软件名称 comparison that Remove
            ' uses, so the two need not agree about the same item.
            Return _entries.Contains(Item)
        End Function
        ''' <summary>
        ''' 删除指定的程序路径，并确定是否删除成功
        ''' </summary>
        ''' <param name="Item">指定的程序路径</param>
        ''' <returns>确定指示</returns>
        Public Function Remove(Item As 程序路径) As Boolean Implements ICollection(Of 程序路径).Remove
            Dim Success As Boolean = False
            Dim Data As 程序路径
            If _isLoaded = False Then
                Load()
            End If
            For Each Data In _entries
                ' An entry matches on 软件名称 alone, and the stored entry, not the argument, is the
                ' one deleted and removed. With no match, nothing is deleted and False is
                ' returned.
                If Data.软件名称 = Item.软件名称 Then
                    Data.删除()
                    _entries.Remove(Data)
                    Success = True
                    ' Leaving right after the removal keeps the loop from stepping on over the
                    ' list it has just changed.
                    Exit For
                End If
            Next
            Return Success
        End Function

        Public Function GetEnumerator() As IEnumerator(Of 程序路径) Implements IEnumerable(Of 程序路径).GetEnumerator
            If _isLoaded = False Then
                Load()
            End If
            ' This returns the list's own enumerator, so callers iterate the live entries rather
            ' than a snapshot.
            Return _entries.GetEnumerator()
        End Function

        ''' <summary>
        ''' This is the non-generic form for IEnumerable, with the same lazy load.
        ''' </summary>
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            If _isLoaded = False Then
                Load()
            End If
            Return _entries.GetEnumerator()
        End Function
    End Class
End Class
End Namespace

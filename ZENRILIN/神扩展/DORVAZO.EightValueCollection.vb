Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO

    ''' <summary>
    ''' The rest of EightValueCollection (DORVAZO.键值VIII.vb holds its first part), after KeyValueCollection7.
    ''' </summary>
    Partial Public NotInheritable Class EightValueCollection(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)

        ''' <summary>
        ''' 索引器: the first entry with this key, or Nothing.
        ''' </summary>
        Default Public ReadOnly Property 项(键名称 As String) As 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)
            Get
                ' A linear scan with the = operator returns the earliest entry with the key;
                ' Nothing for an absent key is what 添加或设置 relies on to choose between insert and
                ' update.
                For Each Item In _entries
                    If Item.键名称 = 键名称 Then Return Item
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' 添加新值; an entry with the same key gets the new values.
        ''' </summary>
        Public Function 添加或设置(键名称 As String, 值1 As 值类型1, 值2 As 值类型2, 值3 As 值类型3, 值4 As 值类型4, 值5 As 值类型5, 值6 As 值类型6, 值7 As 值类型7, 值8 As 值类型8) As 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)
            ' An existing entry is updated in place and keeps its position, so this method never
            ' adds a second entry for a key.
            Dim N = Me(键名称)
            If N Is Nothing Then
                N = New 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8) With {.键名称 = 键名称}
                ' The entry is added before its values are filled; it is a reference, so the
                ' stored entry receives them.
                _entries.Add(N)
            End If
            ' All eight values are overwritten on every call, whether the entry was found or new.
            N.值 = 值1 : N.值2 = 值2 : N.值3 = 值3 : N.值4 = 值4
            N.值5 = 值5 : N.值6 = 值6 : N.值7 = 值7 : N.值8 = 值8
            Return N
        End Function

        ''' <summary>
        ''' The ICollection members are Private, so they are reached only through an interface
        ''' reference.
        ''' </summary>
        Private ReadOnly Property Count As Integer Implements ICollection(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)).Count
            Get
                Return _entries.Count
            End Get
        End Property

        Private ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)).IsReadOnly
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Unlike 添加或设置, this adds without checking the key; a later entry with a repeated key is
        ''' hidden from the indexer, which returns the first.
        ''' </summary>
        Private Sub Add(item As 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)) Implements ICollection(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)).Add
            _entries.Add(item)
        End Sub

        Private Sub Clear() Implements ICollection(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)).Clear
            _entries.Clear()
        End Sub

        ''' <summary>
        ''' List.Contains uses the default equality comparer of the entry type.
        ''' </summary>
        Private Function Contains(item As 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)) As Boolean Implements ICollection(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)).Contains
            Return _entries.Contains(item)
        End Function

        ''' <summary>
        ''' List.CopyTo throws if the array has less room after arrayIndex than there are entries.
        ''' </summary>
        Private Sub CopyTo(array() As 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8), arrayIndex As Integer) Implements ICollection(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)).CopyTo
            _entries.CopyTo(array, arrayIndex)
        End Sub

        ''' <summary>
        ''' Only the first equal entry is removed; the result is False when none matches.
        ''' </summary>
        Private Function Remove(item As 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)) As Boolean Implements ICollection(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)).Remove
            Return _entries.Remove(item)
        End Function

        ''' <summary>
        ''' This is the list's own enumerator, so adding or removing entries during a For Each
        ''' throws InvalidOperationException.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)) Implements IEnumerable(Of 键值VIII(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8)).GetEnumerator
            Return _entries.GetEnumerator()
        End Function

        ''' <summary>
        ''' The non-generic enumerator walks the same list.
        ''' </summary>
        Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _entries.GetEnumerator()
        End Function
    End Class

End Module
End Namespace

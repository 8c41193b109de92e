Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO

    ''' <summary>
    ''' 键名称 generator of the 键值 collections (DORVAZO.键值V.vb): each ToString gives a new decimal
    ''' tick count, later than any handed out before, so keys made in one tick stay unique.
    ''' </summary>
    Friend Class Tick
        Private Shared _last As Long
        Public Overrides Function ToString() As String
            Dim 新值 As Long, 旧值 As Long
            Do
                旧值 = Threading.Interlocked.Read(_last)
                新值 = Math.Max(Date.Now.Ticks, 旧值 + 1)
            Loop Until Threading.Interlocked.CompareExchange(_last, 新值, 旧值) = 旧值
            Return 新值.ToString()
        End Function
    End Class

    ''' <summary>
    ''' 取键名称 (DORVAZO.KeyValueCollection.vb): a new key, made the way DORVAZO.键值V.vb makes it.
    ''' </summary>
    Friend ReadOnly Property 取键名称 As Tick
        Get
            Return New Tick
        End Get
    End Property

    ''' <summary>
    ''' Separator between the entries KeyValueCollection (DORVAZO.KeyValueCollection.vb) writes, one per line like
    ''' the other collections' 输出字符串.
    ''' </summary>
    Friend Const 分割符更替 As String = vbCrLf

    Partial Public NotInheritable Class DualValueEntryCollection(Of 值类型1, 值类型2)
        ''' <summary>
        ''' 取: the second value of the first entry whose first value equals 值1 (a replacement table:
        ''' old value to new value, 替换字段值 in 神扩展.DataGridView与DataTable.vb), or the default when none does.
        ''' </summary>
        Public Function 取(值1 As 值类型1) As 值类型2
            For Each 项 As 键值II(Of 值类型1, 值类型2) In _entries
                If Equals(项.值, 值1) Then Return 项.值2
            Next
            Return Nothing
        End Function
    End Class

End Module
End Namespace

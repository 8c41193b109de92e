Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    Partial Friend Class 列编辑
        ''' <summary>
        ''' The cell, list and row of the edit in progress, kept by the in-place editor (神扩展.ListView编辑.vb)
        ''' for the write-back when the editor loses focus.
        ''' </summary>
        Public ValueCacheA As ListViewItem.ListViewSubItem
        Public ValueCacheB As ListView
        Public ValueCacheC As ListViewItem
        ''' <summary>
        ''' Set up the cell's editing yourself: when set, it is called with the row and cell instead
        ''' of the built-in editor control.
        ''' </summary>
        Public Lv子控件设置函数 As Action(Of ListViewItem, ListViewItem.ListViewSubItem)
    End Class

End Module
End Namespace

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    Partial Friend NotInheritable Class ColumnItemBinder
        ''' <summary>
        ''' Called for each column of the row (GroupBuilder.AddRow, 神扩展.数据表辅助类.vb): the first column is the
        ''' item's text already, every later one is added as a sub-item, as ItemBuilder.AppendCell does.
        ''' </summary>
        Friend Sub OnColumnChanged(x As DataColumn)
            ChangeCount += 1
            If ChangeCount = 1 Then Return
            Item.SubItems.Add(CStr(取值(BoundRow, x.ColumnName, "")))
        End Sub
    End Class

End Module
End Namespace

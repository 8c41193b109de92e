' Holds small state classes whose instance methods serve as delegates for the 遍历 iteration helper,
' so each callback can carry state between calls. Some sum a decimal selector over rows. Others
' match columns by name against a column picked by index. The rest fill a ListView: each row
' becomes one item whose text comes from the first column, and the remaining columns become
' sub-items. The grouped variant first creates one ListViewGroup per row list, named from the
' first row, and then adds every row's item to that group.
Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展

        Friend NotInheritable Class DataRowCollectionSumState
            Public Total As Decimal
            Public RowSelector As Func(Of DataRow, Decimal)

            ''' <summary>
            ''' Takes Object so it can be passed as an untyped per-element callback; the cast throws
            ''' if an element is not a DataRow.
            ''' </summary>
            Friend Sub Accumulate(x As Object)
                Total += RowSelector(DirectCast(x, DataRow))
            End Sub
        End Class

        Friend NotInheritable Class DataGridRowCollectionSumState
            Public Total As Decimal
            Public RowSelector As Func(Of DataGridViewRow, Decimal)

            Friend Sub Accumulate(x As Object)
                Total += RowSelector(DirectCast(x, DataGridViewRow))
            End Sub
        End Class

        Friend NotInheritable Class TableFrame
            Public Table As DataTable
        End Class

        ''' <summary>
        ''' Index and Owner must both be set before IsMatch is called.
        ''' </summary>
        Friend NotInheritable Class ColumnFilter
            Public Index As Integer
            Public Owner As TableFrame

            ''' <summary>
            ''' Copies only Index; Owner stays Nothing and must be assigned before IsMatch is used.
            ''' </summary>
            Public Sub New(other As ColumnFilter)
                If other IsNot Nothing Then
                    Index = other.Index
                End If
            End Sub

            ''' <summary>
            ''' Compares names case-insensitively by lowercasing both sides, so "Name" matches
            ''' "NAME"; it throws if Index is outside Owner.Table's column range.
            ''' </summary>
            Friend Function IsMatch(x As DataColumn) As Boolean
                Return x.ColumnName.ToLower = Owner.Table.Columns(Index).ColumnName.ToLower
            End Function
        End Class

        Friend NotInheritable Class TableCopy
            Public Table As DataTable

            ''' <summary>
            ''' Copies the Table reference, so both instances share one DataTable.
            ''' </summary>
            Public Sub New(other As TableCopy)
                If other IsNot Nothing Then
                    Table = other.Table
                End If
            End Sub
        End Class

        Friend NotInheritable Class IndexedColumnFilter
            Public Index As Integer
            Public Owner As TableCopy

            ''' <summary>
            ''' As with ColumnFilter, Owner is not copied.
            ''' </summary>
            Public Sub New(other As IndexedColumnFilter)
                If other IsNot Nothing Then
                    Index = other.Index
                End If
            End Sub

            Friend Function IsMatch(x As DataColumn) As Boolean
                Return x.ColumnName.ToLower = Owner.Table.Columns(Index).ColumnName.ToLower
            End Function
        End Class

        Friend NotInheritable Class ListViewPopulator
            Public ListView As System.Windows.Forms.ListView
            Public Table As DataTable
            Public RowAction As Action(Of ListViewItem)

            Friend Sub AddColumns(x As DataColumn)
                ListView.Columns.Add(x.Caption)
            End Sub

            ''' <summary>
            ''' Builds a fresh ItemBuilder per row so each row's column counter starts at zero.
            ''' RowAction runs before the item is added to the ListView.
            ''' </summary>
            Friend Sub PopulateItems(行 As DataRow)
                Dim g As New ItemBuilder()
                g.Row = 行
                g.Counter = 0
                Dim text As String = CStr(取值(g.Row, Table.Columns(0).ColumnName, ""))
                g.Item = New ListViewItem(text)
                Table.Columns.遍历(AddressOf g.AppendCell)
                If RowAction IsNot Nothing Then RowAction.Invoke(g.Item)
                ListView.Items.Add(g.Item)
            End Sub
        End Class

        Friend NotInheritable Class ItemBuilder
            Public Counter As Integer
            Public Item As ListViewItem
            Public Row As DataRow

            ''' <summary>
            ''' The first column is skipped because its value is already the item's text; for
            ''' columns A, B, C, only B and C become sub-items, in column order.
            ''' </summary>
            Friend Sub AppendCell(x As DataColumn)
                Counter += 1
                If Counter = 1 Then Return
                Item.SubItems.Add(取值(Row, x.ColumnName, ""))
            End Sub
        End Class

        Friend NotInheritable Class GroupedListBinder
            Public ListView As System.Windows.Forms.ListView
            Public ValueSelector As Func(Of Object, Object)
            Public ColumnName As String
            Public GroupNameSelector As Func(Of Object, String)
            Public GroupListView As System.Windows.Forms.ListView
            Public Table As DataTable
            Public ItemTable As DataTable
            Public ItemAction As Action(Of ListViewItem)

            Friend Sub AddColumn(x As DataColumn)
                ListView.Columns.Add(x.Caption)
            End Sub

            Friend Function SelectValue(x As DataRow) As Object
                Return ValueSelector.Invoke(x(ColumnName))
            End Function

            ''' <summary>
            ''' An empty list adds neither a group nor items. Otherwise the group name comes from
            ''' the first row's ColumnName value only. The group goes into GroupListView, while the
            ''' items go into ListView, which may be a different control.
            ''' </summary>
            Friend Sub BuildGroups(XX As List(Of DataRow))
                Dim b As New GroupBuilder()
                b.Owner = Me
                If XX.Count <> 0 Then
                    b.Group = New ListViewGroup(GroupNameSelector.Invoke(XX(0)(ColumnName)))
                    GroupListView.Groups.Add(b.Group)
                    遍历(Of DataRow)(CType(XX, ICollection(Of DataRow)), AddressOf b.AddRow)
                End If
            End Sub
        End Class

        Friend NotInheritable Class GroupBuilder
            Public Group As ListViewGroup
            Public Owner As GroupedListBinder

            ''' <summary>
            ''' Each item is tagged with ItemTable and placed in this builder's group. Unlike
            ''' ListViewPopulator, ItemAction runs after the item has been added to the ListView.
            ''' </summary>
            Friend Sub AddRow(行 As DataRow)
                Dim b As New ColumnItemBinder()
                b.BoundRow = 行
                b.ChangeCount = 0
                Dim text As String = CStr(取值(b.BoundRow, Owner.Table.Columns(0).ColumnName, ""))
                b.Item = New ListViewItem(text)
                b.Item.Tag = Owner.ItemTable
                b.Item.Group = Group
                Owner.Table.Columns.遍历(AddressOf b.OnColumnChanged)
                Owner.ListView.Items.Add(b.Item)
                If Owner.ItemAction IsNot Nothing Then
                    Owner.ItemAction.Invoke(b.Item)
                End If
            End Sub
        End Class

        Partial Friend NotInheritable Class ColumnItemBinder
            Public ChangeCount As Integer
            Public Item As ListViewItem
            Public BoundRow As DataRow
        End Class

    End Module
End Namespace

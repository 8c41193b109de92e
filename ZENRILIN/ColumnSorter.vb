Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Namespace ZENRILIN
Friend Class ColumnSorter
    Implements System.Collections.IComparer
    Private ColumnToSort As Integer
    Private OrderOfSort As SortOrder
    ''' <summary>
    ''' Uses the current culture, so text columns sort by the user's culture rules rather than by
    ''' character codes.
    ''' </summary>
    Private ReadOnly ObjectCompare As System.Collections.Comparer

    ' Shows the sort arrow in the header of the sorted column and removes it from the other columns.
    Friend Shared Sub SetHeaderSortIcon(ByVal listViewControl As ListView, ByVal columnIndex As Integer, ByVal order As SortOrder)
        ' LVM_GETHEADER
        Dim columnHeader As IntPtr = NativeMethods.SendMessage(listViewControl.Handle, &H101FUI, IntPtr.Zero, IntPtr.Zero)
        ' Every column is visited so that an arrow left over from an earlier sort on another
        ' column is removed.
        For columnNumber As Integer = 0 To listViewControl.Columns.Count - 1
            ' The column position is passed in wParam of the header item messages.
            Dim columnPtr As New IntPtr(columnNumber)
            Dim lvColumn As New LVCOLUMN
            ' HDI_FORMAT
            lvColumn.mask = 4
            ' HDM_GETITEM
            NativeMethods.SendMessage(columnHeader, &H120B, columnPtr, lvColumn)
            ' Only the column at columnIndex is marked, and only when order is not None. Passing
            ' None clears the marks on every column.
            If order <> SortOrder.None AndAlso columnNumber = columnIndex Then
                Select Case order
                    Case SortOrder.Ascending
                        lvColumn.iSubItem = lvColumn.iSubItem And Not &H200
                        lvColumn.iSubItem = lvColumn.iSubItem Or &H400
                    Case SortOrder.Descending
                        lvColumn.iSubItem = lvColumn.iSubItem And Not &H400
                        lvColumn.iSubItem = lvColumn.iSubItem Or &H200
                End Select
                lvColumn.iSubItem = lvColumn.iSubItem Or &H1000
            Else
                lvColumn.iSubItem = lvColumn.iSubItem And Not &H200 And Not &H400 And Not &H1000
            End If
            ' HDM_SETITEM
            NativeMethods.SendMessage(columnHeader, &H120C, columnPtr, lvColumn)
        Next
    End Sub

    ' Class constructor.  Initializes various elements
    Public Sub New()
        ' Initialize the column to '0'.
        ColumnToSort = 0

        ' Initialize the sort order to 'none'.
        OrderOfSort = SortOrder.None

        ' Initialize the comparer object.
        ObjectCompare = New System.Collections.Comparer(CultureInfo.CurrentCulture)
    End Sub

    ' This method is inherited from the IComparer interface.
    ' It compares the two objects passed, using the values kept in the tags when both have one.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim compareResult As Integer

        ' Any failure counts the pair as equal instead of stopping the sort. Examples are a column
        ' index past a row's subitems, or tags of types that cannot be compared with each other.
        Try
            ' Cast the objects to be compared to ListViewItem objects
            Dim listviewX As ListViewItem = DirectCast(x, ListViewItem)
            Dim listviewY As ListViewItem = DirectCast(y, ListViewItem)

            compareResult = 0
            ' Tags are used only when both rows have one, so numbers kept in tags sort by value.
            ' Tags 9 and 10 put 9 first, while the texts "9" and "10" put "10" first. If only one
            ' row has a tag, both rows fall back to text.
            If listviewX.SubItems(ColumnToSort).Tag IsNot Nothing AndAlso listviewY.SubItems(ColumnToSort).Tag IsNot Nothing Then
                ' Compare the values kept in the tags
                compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Tag, listviewY.SubItems(ColumnToSort).Tag)
            Else
                ' Compare the two items
                compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)
            End If

            ' Calculate correct return value based on object comparison
            If OrderOfSort = SortOrder.Ascending Then
                ' Ascending sort is selected, return typical result of compare operation
                Return compareResult
            ElseIf OrderOfSort = SortOrder.Descending Then
                ' Descending sort is selected, return negative result of compare operation
                Return (-compareResult)
            Else
                ' Return '0' to indicate they are equal
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ' Gets or sets the number of the column to which to apply the sorting operation.
    Public Property SortColumn() As Integer
        Set
            ' Not range-checked. An index beyond a row's subitems makes every comparison of that
            ' row return 0.
            ColumnToSort = value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    ' Gets or sets the order of sorting to apply (for example, 'Ascending' or 'Descending').
    Public Property SortOrder() As SortOrder
        Set
            ' None makes Compare return 0 for every pair.
            OrderOfSort = value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property

    Friend Class NativeMethods

#Region "Methods"

        <DllImport("user32.dll")> _
        Friend Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

        End Function

        ''' <summary>
        ''' lParam is passed by reference, so a get fills the structure and a set sends the same
        ''' values back.
        ''' </summary>
        <DllImport("user32.dll")> _
        Friend Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal wParam As IntPtr, ByRef lParam As LVCOLUMN) As IntPtr

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Marshaled in declaration order, so the fields must keep this order and these sizes to match
    ''' the native layout.
    ''' </summary>
    Public Structure LVCOLUMN

#Region "Fields"

        Public mask As Int32

        Public fmt As Int32

        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPTStr)> _
        Public pszText As System.String

        Public cchTextMax As IntPtr

        Public cx As Int32

        Public iSubItem As Int32

        Public iImage As Int32

        Public iOrder As Int32

        Public cxMin As Int32

#End Region

    End Structure

End Class
End Namespace

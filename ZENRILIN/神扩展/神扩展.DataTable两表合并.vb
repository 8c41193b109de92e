' Builds a new DataTable whose columns are the first table's columns followed by any columns of
' the second table whose names are not already present. It then appends copies of the first
' table's rows and afterwards the second table's rows.
Imports System.Web.Script.Serialization
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Drawing

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "数据处理"
Function 合并(Dt As DataTable, 被合并的数据表 As DataTable) As DataTable
	Dim dc As New List(Of DataColumn)

	For 列数 As Integer = 0 To Dt.Columns.Count - 1
		' Fresh DataColumn objects are created because a column can belong to only one table.
		dc.Add(New DataColumn(Dt.Columns(列数).ColumnName, Dt.Columns(列数).DataType, Dt.Columns(列数).Expression, Dt.Columns(列数).ColumnMapping))
	Next

	If 被合并的数据表 IsNot Nothing Then
		For 列数 As Integer = 0 To 被合并的数据表.Columns.Count - 1
			' For a shared name, the first table's type and expression are kept.
			If 包含(dc, Function(x) x.ColumnName = 被合并的数据表.Columns(列数).ColumnName) Then Continue For
			dc.Add(New DataColumn(被合并的数据表.Columns(列数).ColumnName, 被合并的数据表.Columns(列数).DataType, 被合并的数据表.Columns(列数).Expression, 被合并的数据表.Columns(列数).ColumnMapping))
		Next
	End If

	Dim dts As New DataTable
	For 列数 As Integer = 0 To dc.Count - 1
		dts.Columns.Add(dc(列数))
	Next

	'------填入新数据
	If Dt.Rows.Count <> 0 Then
		For 行数 As Integer = 0 To Dt.Rows.Count - 1
			Dim dr As DataRow = Dt.Rows(行数)
			Dim nr As DataRow = dts.NewRow
			For 列数 As Integer = 0 To Dt.Columns.Count - 1
				Dim 列名 As String = Dt.Columns(列数).ColumnName
				nr(列名) = dr(列名)
			Next
			dts.Rows.Add(nr)
		Next
	End If

	' With no second table or no rows in it, the result holds just the first table's data.
	If 被合并的数据表 Is Nothing OrElse 被合并的数据表.Rows.Count = 0 Then Return dts

	For 行数 As Integer = 0 To 被合并的数据表.Rows.Count - 1
		Dim dr As DataRow = 被合并的数据表.Rows(行数)
		Dim nr As DataRow = dts.NewRow
		' Only the source table's columns are set. For example, merging A,B with B,C gives A,B,C,
		' and the second table's rows leave A unset.
		For 列数 As Integer = 0 To 被合并的数据表.Columns.Count - 1
			Dim 列名 As String = 被合并的数据表.Columns(列数).ColumnName
			nr(列名) = dr(列名)
		Next
		dts.Rows.Add(nr)
	Next

	Return dts
End Function
#End Region


End Module
End Namespace

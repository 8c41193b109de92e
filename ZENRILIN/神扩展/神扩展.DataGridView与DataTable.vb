' These extensions link plain objects, DataGridView and DataTable. Grid columns are built from a
' type's field and property names, and rows are then filled by matching each column's header text
' against those same names, so the header is what joins the two steps. Other helpers remove
' DataTable columns by name or index, replace one column's values through a lookup, number weeks,
' choose between two values, and turn a DataTable into bytes and back. DS序列化压缩 runs the table
' through 序列化成Bytes数组_DS格式 and then 压缩. DS反序列化解压缩到DataTable undoes this in reverse order.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO.Compression
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    <DSAPI扩展("为DataGridView添加列", "从对象字段属性生成列", "", DSChm, ChmNameSpace & "/ZENRILIN.神扩展/从对象字段属性生成列.html", "作者甲")>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 从对象字段属性生成列(DGV As DataGridView, 来源对象 As Object, Optional 先清空原有的列 As Boolean = True)
        If 先清空原有的列 Then DGV.Columns.Clear()
        ' 来源对象 must not be Nothing, because GetType on Nothing throws NullReferenceException.
        Dim 来源类型 As Type = 来源对象.GetType()
        遍历(Of String)(CType(获取所有字段(来源类型, False), ICollection(Of String)), Sub(X As String) DGV.Columns.Add(X, X))
        遍历(Of String)(CType(获取所有属性(来源类型, False), ICollection(Of String)), Sub(X As String) DGV.Columns.Add(X, X))
    End Sub
    <DSAPI扩展("为DataGridView添加列", "从对象字段属性生成列", "", DSChm, ChmNameSpace & "/ZENRILIN.神扩展/从对象字段属性生成列.html", "作者甲")>
    <System.Runtime.CompilerServices.Extension>
    Public Sub 从对象字段属性生成列(DGV As DataGridView, 来源类型 As Type, Optional 先清空原有的列 As Boolean = True)
        If 先清空原有的列 Then DGV.Columns.Clear()
        遍历(Of String)(CType(获取所有字段(来源类型, False), ICollection(Of String)), Sub(X As String) DGV.Columns.Add(X, X))
        遍历(Of String)(CType(获取所有属性(来源类型, False), ICollection(Of String)), Sub(X As String) DGV.Columns.Add(X, X))
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function 生成DataGridViewRow(Of T As Class)(来源对象 As T, DGV As DataGridView) As DataGridViewRow
        Dim 值列表 As New List(Of String)
        Dim 字段字典 = 获取所有字段(来源对象, False)
        Dim 属性字典 = 获取所有属性(来源对象, False)
        For I = 0 To DGV.Columns.Count - 1
            ' Columns.Add(name, header) creates text box columns. A grid holding any other column
            ' type makes this cast throw InvalidCastException.
            Dim Col = CType(DGV.Columns(I), DataGridViewTextBoxColumn)
            ' Fields are matched before properties, so when a field and a property share a header,
            ' the field's value is used.
            Dim Pass = 其中一个(字段字典, Function(X) X.键 = Col.HeaderText)
            If 存在(Pass) Then
                '如果是Nullable就尝试获取里面的值
                If Pass.值 Is Nothing Then
                    值列表.Add("")
                    Continue For
                Else
                    Select Case Pass.值.GetType().IsGenericType
                        Case True
                            值列表.Add(CStr(Pass.值))
                        Case Else
                            值列表.Add(If(Pass.值 Is Nothing, "", CStr(Pass.值)))
                    End Select
                    Continue For
                End If
            End If
            Dim Pass1 = 其中一个(属性字典, Function(X) X.键 = Col.HeaderText)
            If 存在(Pass1) Then
                If Pass1.值 Is Nothing Then
                    值列表.Add("")
                    Continue For
                Else
                    Select Case Pass1.值.GetType().IsGenericType
                        Case True
                            值列表.Add(CStr(Pass1.值))
                        Case Else
                            值列表.Add(If(Pass1.值 Is Nothing, "", CStr(Pass1.值)))
                    End Select
                    Continue For
                End If
            End If

            值列表.Add("")
        Next
        ' The row gets one cell per grid column, in column order, and is not added to the grid.
        ' For example, with columns Name and Age and an object that has only a Name field set to
        ' "A", the cells are "A" and "".
        Dim 行 As New DataGridViewRow
        遍历(Of String)(CType(值列表, ICollection(Of String)), Sub(X As String) 行.Cells.Add(New DataGridViewTextBoxCell() With {.Value = X}))
        Return 行
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub 替换字段值(Dt As DataTable, 要替换的字段名 As String, 替换字典 As DORVAZO.DualValueEntryCollection(Of Object, Object))
        遍历(Dt.Rows, Sub(X As DataRow)
                     ' Each row's value in the named column is overwritten with what 替换字典.取
                     ' returns for the current value.
                     X(要替换的字段名) = 替换字典.取(X(要替换的字段名))
                 End Sub)
    End Sub



#Region "修改DataTable"

    <DSAPI扩展("数据表操作", "删除列", "", DSChm, ChmNameSpace & "/ZENRILIN.神扩展/删除列.html", "作者甲")>
    <System.Runtime.CompilerServices.Extension, DisplayName("删除列(列名)")>
    Public Function 删除列(Dt As DataTable, ParamArray 列名() As String) As DataTable
        ' The table is changed in place, and the same instance is returned so that calls can be
        ' chained.
        If 不存在(列名) Then Return Dt
        遍历(Of String)(CType(列名, ICollection(Of String)), Sub(X As String)
                       ' DataColumnCollection.Remove(String) throws ArgumentException for an
                       ' unknown name, and columns removed before that point stay removed.
                       Dt.Columns.Remove(X)
                   End Sub)
        Return Dt
    End Function

    <DSAPI扩展("数据表操作", "删除列", "", DSChm, ChmNameSpace & "/ZENRILIN.神扩展/删除列.html", "作者甲")>
    <System.Runtime.CompilerServices.Extension, DisplayName("删除列[N()](列号)")>
    Public Function 删除列(Dt As DataTable, ParamArray 列号() As Integer) As DataTable
        ' Indexes are first turned into DataColumn objects, so every index refers to the column's
        ' original position. For example, 0 and 1 on columns A, B and C remove A and B and leave
        ' C.
        Dim 列序号 As Integer
        Dim 多个列 As New List(Of DataColumn)

        If 不存在(列号) Then Return Dt
        遍历(Of Integer)(CType(列号, ICollection(Of Integer)), Sub(X As Integer)
                       多个列.Add(Dt.Columns(X))
                   End Sub)
        列序号 = 多个列.Count - 1
        While 列序号 >= 0
            Dt.Columns.Remove(多个列(列序号))
            列序号 -= 1
        End While
        Return Dt
    End Function

    <DSAPI扩展("数据表操作", "删除列", "", DSChm, ChmNameSpace & "/ZENRILIN.神扩展/删除列.html", "作者甲")>
    <System.Runtime.CompilerServices.Extension, DisplayName("删除列(单个列名)")>
    Public Function 删除列(Dt As DataTable, 列名 As String) As DataTable
        If 不存在(列名) Then Return Dt
        ' Unlike the ParamArray overload, this one ignores a name that is not found.
        Dim Cols = 其中一个(Of DataColumn)(Dt.Columns, Function(X) X.ColumnName = 列名)
        If 存在(Cols) Then Dt.Columns.Remove(Cols)
        Return Dt
    End Function

    <DSAPI扩展("数据表操作", "删除列", "", DSChm, ChmNameSpace & "/ZENRILIN.神扩展/删除列.html", "作者甲")>
    <System.Runtime.CompilerServices.Extension, DisplayName("删除列(单个列号)")>
    Public Function 删除列(Dt As DataTable, 列号 As Integer) As DataTable
        ' The index is not range-checked here.
        Dt.Columns.RemoveAt(列号)
        Return Dt
    End Function

#End Region


#Region "数据操作"

    <DSAPI扩展("常用公式", "今年第几周", "", DSChm, ChmNameSpace & "/ZENRILIN.神扩展/今年第几周.html", "作者乙")>
    <System.Runtime.CompilerServices.Extension>
    Public Function 今年第几周(时间 As Date) As Integer
        ' With FirstDay and Monday, week 1 runs from January 1 to the first Sunday. If January 1
        ' is a Wednesday, January 6 (a Monday) begins week 2.
        Return New Globalization.GregorianCalendar(Globalization.GregorianCalendarTypes.Localized).GetWeekOfYear(时间, Globalization.CalendarWeekRule.FirstDay, DayOfWeek.Monday)
    End Function


#End Region


#Region "运算符"
    <DSAPI扩展("包装函数", "运算符", "", DSChm, ChmNameSpace & "/ZENRILIN.神扩展/运算符.html", "作者丙")>
    Public Function 取值(T As Boolean, True时 As Object, False时 As Object) As Object
        If T Then
            Return True时
        Else
            Return False时
        End If
    End Function

    <DSAPI扩展("包装函数", "运算符", "", DSChm, ChmNameSpace & "/ZENRILIN.神扩展/序列化与反序列化.html", "作者甲")>
    Public Function 取值(Of T)(T1 As Boolean, True时 As T, False时 As T) As T
        If T1 Then
            Return True时
        Else
            Return False时
        End If
    End Function

#End Region


#Region "序列化"

    <System.Runtime.CompilerServices.Extension>
    Public Function DS序列化压缩(Dt As DataTable) As Byte()
        ' For a Nothing table, 空值 is returned without serializing anything.
        Return If(不存在(Dt), 空值, 压缩(序列化成Bytes数组_DS格式(Of DataTable)(Dt)))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function DS反序列化解压缩到DataTable(Bts As Byte(), Optional 处理失败时引发异常 As Boolean = True) As DataTable
        Dim 结果 As DataTable
        Try
            结果 = 反序列化_DS格式(Of DataTable)(解压缩(Bts))
        Catch ex As Exception
            ' When 处理失败时引发异常 is False, any exception from 解压缩 or 反序列化_DS格式 results in Nothing
            ' instead.
            If 处理失败时引发异常 Then Throw ex
            结果 = Nothing
        End Try
        Return 结果
    End Function

#End Region

End Module
End Namespace

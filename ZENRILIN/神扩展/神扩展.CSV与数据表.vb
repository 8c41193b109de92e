' Extension helpers over DataTable and DataRow plus a few general utilities: cell lookup,
' reflection-based instance creation, predicate scans over rows, columns and collections, CSV
' parsing into a DataTable, row and column joining, repeat loops, and byte-array-to-number
' conversion. The three CSV loaders share one flow: split the text into lines, build columns from
' the first line, then turn every later line into a row. They rely on the module's helpers 遍历, 移除项
' and 合并成字符串 for iteration, line filtering and joining.
Imports System.IO
Imports System.Text

Namespace ZENRILIN.神扩展
    ''' <summary> 此类仅用于提供API扩展 </summary>
    Partial Public Module 神扩展
        ''' <summary> 得到指定行列号的值 </summary>
        Public Function 单元格值(TB As DataTable, 行号 As Integer, 列号 As Integer) As Object
            ' An out-of-range row index throws from the Rows indexer; the returned value is the
            ' raw cell object, so an empty cell comes back as DBNull rather than Nothing.
            Return TB.Rows(行号)(列号)
        End Function

        ''' <summary>
        ''' An unknown column name makes the DataRow indexer throw ArgumentException.
        ''' </summary>
        Public Function 单元格值(TB As DataTable, 行号 As Integer, 列名称 As String) As Object
            Return TB.Rows(行号)(列名称)
        End Function

        Public Function 单元格值(TB As DataRow, 列号 As Integer) As Object
            Return TB(列号)
        End Function

        Public Function 单元格值(TB As DataRow, 列名称 As String) As Object
            Return TB(列名称)
        End Function

        ''' <summary>
        ''' Activator.CreateInstance needs a public parameterless constructor on 类型, otherwise it
        ''' throws MissingMethodException; the resulting object is then converted to T.
        ''' </summary>
        Public Function 创建实例(Of T As Class)(类型 As Type) As T
            Return Activator.CreateInstance(类型)
        End Function

        Public Function 创建实例(类型 As Type) As Object
            Return Activator.CreateInstance(类型)
        End Function

        ''' <summary> 创建相同类型的新的实例 </summary>
        Public Function 创建新的实例(Of T As Class)(对象 As T) As T
            ' Uses the runtime type of 对象, not T, so passing a subclass instance typed as its base
            ' class yields a new subclass instance.
            Return Activator.CreateInstance(对象.GetType)
        End Function

        ''' <summary> 检查指定行中是否有满足条件的值 </summary>
        Public Function 包含(DR As DataRowCollection, 查找条件 As Func(Of DataRow, Boolean)) As Boolean
            ' Stops at the first matching row; an empty collection returns False without calling
            ' the predicate.
            For i As Integer = 0 To DR.Count - 1
                If 查找条件(DR(i)) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary> 检查指定行中是否有满足条件的值 </summary>
        Public Function 包含(DR As DataColumnCollection, 查找条件 As Func(Of DataColumn, Boolean)) As Boolean
            For i As Integer = 0 To DR.Count - 1
                If 查找条件(DR(i)) Then Return True
            Next
            Return False
        End Function

        ''' <summary> 从CSV文件创建数据表 </summary>
        ''' <param name="CSV文件路径"></param>
        ''' <param name="首行为标题行">首行为标题行</param>
        ''' <returns></returns>
        Public Function 从CSV文件创建DataTable(CSV文件路径 As String, Optional 首行为标题行 As Boolean = True, Optional 分割符 As Char = ",") As DataTable
            ' Encoding.Default is the system's default encoding, so a file saved in another
            ' encoding needs the overload that takes an encoding.
            Dim Lines = File.ReadAllLines(CSV文件路径, Encoding.Default)
            Dim DT As New DataTable
            ' The first line always fixes the column count, even without a header. An empty file
            ' makes Lines(0) throw. Fields are cut with a plain Split on the separator, so quotes
            ' get no special treatment.
            Dim Titles = Lines(0).Split(分割符)
            If 首行为标题行 Then
                遍历(Titles, Sub(标题) DT.Columns.Add(标题))
            Else
                For i As Integer = 0 To Titles.Length - 1
                    DT.Columns.Add(String.Concat("Column", i + 1))
                Next
            End If
            遍历(Lines,
                 Sub(行, I0)
                     If I0 = 0 AndAlso 首行为标题行 Then Return
                     Dim Columns = 行.Split(分割符)
                     Dim NewLine = DT.NewRow
                     For i As Integer = 0 To Columns.Length - 1
                         ' A line with fewer fields than columns leaves the remaining cells
                         ' DBNull; a line with more fields makes the column indexer throw.
                         NewLine(i) = Columns(i)
                     Next
                     DT.Rows.Add(NewLine)
                 End Sub)
            Return DT
        End Function

        ''' <summary> 从CSV文件创建数据表 </summary>
        ''' <param name="CSV文件路径">CSV文件路径</param>
        ''' <param name="编码">CSV文件的编码</param>
        ''' <param name="首行为标题行">首行为标题行</param>
        ''' <returns></returns>
        Public Function 从CSV文件创建DataTable(CSV文件路径 As String, 编码 As Encoding, Optional 首行为标题行 As Boolean = True, Optional 分割符 As Char = ",") As DataTable
            ' Same flow as the overload above, except the caller chooses the text encoding.
            Dim Lines = File.ReadAllLines(CSV文件路径, 编码)
            Dim DT As New DataTable
            Dim Titles = Lines(0).Split(分割符)
            If 首行为标题行 Then
                遍历(Titles, Sub(标题) DT.Columns.Add(标题))
            Else
                For i As Integer = 0 To Titles.Length - 1
                    DT.Columns.Add(String.Concat("Column", i + 1))
                Next
            End If
            遍历(Lines,
                 Sub(行, I0)
                     If I0 = 0 AndAlso 首行为标题行 Then Return
                     Dim Columns = 行.Split(分割符)
                     Dim NewLine = DT.NewRow
                     For i As Integer = 0 To Columns.Length - 1
                         NewLine(i) = Columns(i)
                     Next
                     DT.Rows.Add(NewLine)
                 End Sub)
            Return DT
        End Function

        ''' <summary> 从CSV字符串创建数据表 </summary>
        ''' <param name="CSV字符串">CSV文件内容组成的字符串</param>
        ''' <param name="首行为标题行">首行为标题行</param>
        ''' <returns></returns>
        Public Function 从CSV字符串创建DataTable(CSV字符串 As String, Optional 首行为标题行 As Boolean = True, Optional 分割符 As Char = ",") As DataTable
            ' Splits only on CR+LF, so text with bare LF line breaks stays a single line. The
            ' result then goes through 移除项 with an empty string before the header is read.
            Dim Lines = 移除项(CSV字符串.Split({vbCrLf}, StringSplitOptions.None), "", True)
            Dim DT As New DataTable
            Dim Titles = Lines(0).Split(分割符)
            If 首行为标题行 Then
                遍历(Titles, Sub(标题) DT.Columns.Add(标题))
            Else
                For i As Integer = 0 To Titles.Length - 1
                    DT.Columns.Add(String.Concat("Column", i + 1))
                Next
            End If
            遍历(Lines, Sub(行, I0)
                            If I0 = 0 AndAlso 首行为标题行 Then Return
                            Dim Columns = 行.Split(分割符)
                            Dim NewLine = DT.NewRow
                            For i As Integer = 0 To Columns.Length - 1
                                NewLine(i) = Columns(i)
                            Next
                            DT.Rows.Add(NewLine)
                        End Sub)
            Return DT
        End Function

        ''' <summary> 将指定列按行生成字符串 </summary>
        ''' <param name="Cl">需要处理的列</param>
        ''' <param name="分割符">分割符</param>
        Public Function 整列生成字符串(Cl As DataColumn, Optional 分割符 As String = vbCrLf) As String
            Dim List As New List(Of String)
            ' Reads the column's own owning table. For each row it takes the value at Cl.Ordinal
            ' and converts it with ToString, so DBNull becomes an empty string.
            Dim DT = Cl.Table
            For i As Integer = 0 To DT.Rows.Count - 1
                List.Add(DT.Rows(i)(Cl.Ordinal).ToString())
            Next
            ' A table with no rows returns an empty string without calling the join helper.
            If List.Count = 0 Then Return ""
            Return 合并成字符串(List, 分割符)
        End Function

        ''' <summary> 将指定行按列生成字符串 </summary>
        ''' <param name="分割符">分割符</param>
        Public Function 整行生成字符串(R As DataRow, Optional 分割符 As String = vbCrLf) As String
            Dim List As New List(Of String)
            For i As Integer = 0 To R.Table.Columns.Count - 1
                List.Add(R(i).ToString())
            Next
            If List.Count = 0 Then Return ""
            Return 合并成字符串(List, 分割符)
        End Function

        ''' <summary> 执行指定的次数 </summary>
        ''' <param name="执行次数">执行次数</param>
        ''' <param name="执行操作">执行的方法</param>
        Public Sub 重复执行(执行次数 As Integer, 执行操作 As Action)
            ' A count of zero or less runs the action no times.
            For i As Integer = 1 To 执行次数
                执行操作()
            Next
        End Sub

        ''' <summary> 执行指定的次数，直到返回值满足指定条件时自动推出循环 </summary>
        ''' <param name="执行次数">执行次数</param>
        ''' <param name="中断条件">当方法的返回值满足此条件时自动推出循环</param>
        ''' <param name="默认返回值">循环次数达到指定次数、但最后一次执行返回值不满足中断条件时，方法的返回值</param>
        ''' <param name="执行操作">执行的方法</param>
        Public Function 重复执行(Of T)(执行次数 As Integer, 中断条件 As Func(Of T, Boolean), 默认返回值 As Object, 执行操作 As Func(Of T)) As T
            ' Each call's result is tested right away, so the first result that meets the
            ' condition is returned and later calls never run.
            For i As Integer = 1 To 执行次数
                Dim GetValue = 执行操作()
                If 中断条件(GetValue) Then
                    Return GetValue
                End If
            Next
            ' Reached when every run failed the condition, or when 执行次数 is zero or less; the
            ' Object default is then converted to T.
            Return 默认返回值
        End Function

        Public Sub 重复执行(执行次数 As Integer, 中断条件 As Func(Of Boolean), 执行操作 As Action)
            For i As Integer = 1 To 执行次数
                执行操作()
                ' The condition is checked after each action, so with a count of at least one the
                ' action always runs once before any exit.
                If 中断条件() Then Return
            Next
        End Sub

        Public Function 转10进制值(B As Byte) As Integer
            Return B
        End Function

        ''' <summary> 将字节数组转换为10进制的数值 </summary>
        ''' <param name="Bts">需要转换的字节数组</param>
        ''' <param name="无符号">如果为True则按无符号的方式转换，否则按有符号的方式转换</param>
        ''' <param name="转为单精度浮点">如果为True则按单精度浮点数的方式转换</param>
        ''' <returns>10进制数值</returns>
        Public Function 转10进制值(Bts As Byte(), Optional 无符号 As Boolean = True, Optional 转为单精度浮点 As Boolean = False) As Decimal
            ' Lengths 0, 3, 5, 6 and 7 pass this check but hit no branch below, so they end at the
            ' final exception.
            If Bts.Length > 8 Then
                Throw New Exception("有效的字节数组长度不能超过8")
            ElseIf Bts.Length = 1 Then
                ' Hex and then base-16 parsing give back the byte value itself, e.g. &HFF becomes
                ' "FF" and then 255. A single byte is never read as a float.
                Return Convert.ToInt32(Hex(Bts(0)), 16)
            End If
            Dim List As New List(Of Byte)   ' 存储整理后的数组
            List.AddRange(Bts)
            ' BitConverter.ToSingle reads the first four bytes, so 8 bytes ignore the last four
            ' and 2 bytes throw ArgumentException.
            If 转为单精度浮点 Then Return BitConverter.ToSingle(Bts, 0)
            If 无符号 Then
                ' BitConverter uses the platform's byte order (BitConverter.IsLittleEndian). On
                ' little-endian machines {&HFF,&HFF} gives 65535 here and -1 in the signed branch,
                ' and {&H01,&H00} gives 1.
                Select Case List.Count
                    Case 2
                        Return BitConverter.ToUInt16(List.ToArray, 0)
                    Case 4
                        Return BitConverter.ToUInt32(List.ToArray, 0)
                    Case 8
                        Return BitConverter.ToUInt64(List.ToArray, 0)
                End Select
            Else
                Select Case List.Count
                    Case 2
                        Return BitConverter.ToInt16(List.ToArray, 0)
                    Case 4
                        Return BitConverter.ToInt32(List.ToArray, 0)
                    Case 8
                        Return BitConverter.ToInt64(List.ToArray, 0)
                End Select
            End If
            Throw New Exception("有效的字节数组长度只能为1、2、4或8")
        End Function

        ''' <summary>
        ''' Copies the list to an array and uses the array overload, so the same length rules apply.
        ''' </summary>
        Public Function 转10进制值(Bts As List(Of Byte), Optional 无符号 As Boolean = True, Optional 转为单精度浮点 As Boolean = False) As Decimal
            Return 转10进制值(Bts.ToArray, 无符号, 转为单精度浮点)
        End Function

        ''' <summary> 所有项都满足指定的条件时返回True 或当集合中没有项时返回True ，否则返回False </summary>
        Public Function 所有项都满足条件(Of T)(查找对象 As ICollection(Of T), 满足条件 As Func(Of T, Boolean)) As Boolean
            Dim Num As Integer = 查找对象.Count - 1
            For index As Integer = 0 To Num
                ' Items that are not of type T are skipped rather than counted as failures. An
                ' empty collection returns True.
                If TypeOf 查找对象(index) Is T Then
                    If 满足条件(查找对象(index)) = False Then Return False
                End If
            Next
            Return True
        End Function

        Public Function 所有项都满足条件(Of T)(查找对象 As ICollection, 满足条件 As Func(Of T, Boolean)) As Boolean
            Dim Num As Integer = 查找对象.Count - 1
            For index As Integer = 0 To Num
                ' The collection is cast and enumerated up to index again on each check, so the
                ' work grows with the square of the item count.
                If TypeOf 查找对象.Cast(Of Object)().ElementAt(index) Is T Then
                    If 满足条件(查找对象.Cast(Of Object)().ElementAt(index)) = False Then Return False
                End If
            Next
            Return True
        End Function

        Public Function 当前程序路径() As String
            ' Application.ExecutablePath returns the full path of the running executable,
            ' including the file name, not just its folder.
            Return System.Windows.Forms.Application.ExecutablePath
        End Function
    End Module
End Namespace

' Converts a DataTable to and from a compact JSON-like text with keys T (table name), C (column
' names) and D (rows), and deserializes ordinary JSON through JavaScriptSerializer. When Base64 is
' on, each name and cell is Base64 encoded as UTF-8, with "+" turned into "-" and "/" into "_".
' Datatable反序列化 reverses that mapping before decoding. Both directions must agree on this flag and
' on the bracket layout.
Imports System.Collections.Generic
Imports System.Data
Imports System.Text
Imports System.Web.Script.Serialization
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Public Class 反射
#Region "Json序列化"
    ''' <summary>
    ''' Json序列化
    ''' </summary>
    Partial Public Class Json序列化
        ''' <summary>
        ''' 序列化DataTable，可传入单元格是否使用Base64编码
        ''' </summary>
        ''' <param name="Dt"></param>
        ''' <param name="Base64单元格编码">默认启用</param>
        ''' <returns></returns>
        Public Shared Function DataTable序列化(ByVal Dt As DataTable, Optional ByVal Base64单元格编码 As Boolean = True) As String
            ' Fragments are collected and joined once at the end. For a table named A with columns
            ' x,y and one row (1,2), unencoded, the result is {"T":"A","C":[x,y]},"D":[{[1,2]}]]}.
            Dim _AL1 As List(Of String) = New List(Of String)
            #Region "生成头部信息"
            _AL1.Add("{")
            ' A Nothing table name is written as "E".
            _AL1.Add("""T"":""" & If(Dt.TableName, "E"))
            _AL1.Add(""",""C"":")

            '获取列
            Dim 全部列 As List(Of String) = New List(Of String)
            For i As Integer = 0 To Dt.Columns.Count - 1
                If Base64单元格编码 Then
                    全部列.Add(Dt.Columns(i).ColumnName.Trim.转Base64(Encoding.UTF8).替换("+", "-", True).替换("/", "_", True))
                Else
                    全部列.Add(Dt.Columns(i).ColumnName)
                End If
            Next
            _AL1.Add("[" & String.Join(",", 全部列.ToArray()))
            _AL1.Add("]}")
            _AL1.Add(",""D"":[")
            #End Region

            #Region "生成数据集信息"
            For _行数计数 As Integer = 0 To Dt.Rows.Count - 1
                _AL1.Add("{")
                Dim _DtR As DataRow = Dt.Rows(_行数计数)
                Dim _AL2 As List(Of String) = New List(Of String)
                For _列数计数 As Integer = 0 To Dt.Columns.Count - 1
                    Dim 列 As DataColumn = Dt.Columns(_列数计数)
                    ' DBNull cells, and cells that the loose comparison with Nothing treats as
                    ' empty, get a default chosen by column type instead of their text.
                    If IsDBNull(_DtR(_列数计数)) OrElse _DtR(_列数计数) = Nothing Then
                        '空值按列类型补默认值
                        Dim _空值 As String = ""
                        Dim _类型 As String = 列.DataType.ToString
                        ' Int32 and Double become "0" and DateTime becomes 1900-01-01 00:00:00.
                        ' Every other type becomes an empty string.
                        If _类型 = "System.Int32" OrElse _类型 = "System.Double" Then
                            _空值 = "0"
                        ElseIf _类型 = "System.DateTime" Then
                            _空值 = "1900-01-01 00:00:00"
                        End If
                        If Base64单元格编码 Then
                            ' An empty default is left as is, so an empty cell stays empty even in
                            ' Base64 mode.
                            If Len(_空值) <> 0 Then
                                _空值 = _空值.转Base64(Encoding.UTF8).替换("+", "-", True).替换("/", "_", True)
                            End If
                        End If
                        _AL2.Add(_空值)
                    Else
                        Dim _DT1 As String = _DtR(_列数计数).ToString
                        '日期/时间
                        If 列.DataType.ToString = "System.DateTime" Then
                            ' Dates use a fixed 24-hour pattern, so the text does not depend on
                            ' the current culture.
                            _DT1 = CDate(_DtR(_列数计数)).ToString("yyyy-MM-dd HH:mm:ss")
                        End If
                        If Base64单元格编码 Then
                            _AL2.Add(_DT1.转Base64(Encoding.UTF8).替换("+", "-", True).替换("/", "_", True))
                        Else
                            _AL2.Add(_DT1)
                        End If
                    End If
                Next
                _AL1.Add("[" & String.Join(",", _AL2.ToArray()))
                ' A comma is written only between rows, so the last row closes without one.
                If _行数计数 <> Dt.Rows.Count - 1 Then
                    _AL1.Add("]},")
                Else
                    _AL1.Add("]}")
                End If
            Next
            _AL1.Add("]")
            _AL1.Add("]}")
            Return String.Join("", _AL1.ToArray())
            #End Region
        End Function
        ''' <summary>
        ''' 自定义J转对象，反序列号失败由程序处理
        ''' </summary>
        ''' <param name="Json字符串"></param>
        ''' <returns></returns>
        Public Shared Function 反序列化(Of T)(ByVal Json字符串 As String) As T
            Try
                ' On any exception the error text goes to the trace output and the default of T is
                ' returned, so callers must check for Nothing.
                Return New JavaScriptSerializer().Deserialize(Of T)(Json字符串)
            Catch ex As Exception
                Call DbgView监视0层(ex.ToString, "", "", Nothing)
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' 将Json序列化的DataTable字符串还原为DataTable
        ''' </summary>
        ''' <param name="S">Json序列化的DataTable字符串</param>
        ''' <returns></returns>
        Public Shared Function Datatable反序列化(ByVal S As String, Optional ByVal Base64单元格解码 As Boolean = True) As System.Data.DataTable
            Dim 状态 As ParseState = New ParseState(Nothing)
            状态.DecodeBase64 = Base64单元格解码
            状态.Table = New DataTable
            状态.Quote = """"c
            状态.Table.TableName = S.提取中间文本("""T"":", """,", "", False).Trim(状态.Quote).ToString

            ' The column list is the text between ,"C": and ]}, cleaned of leftover quote-comma
            ' and bracket text, then split on commas.
            Dim _Split1() As String = S.提取中间文本(""",""C"":", "]}", "", False).移除({""",", "["}).Trim(状态.Quote).ToString.分割(",", True)
            Dim _cclei As Integer = _Split1.Length - 1

            For _计数器 As Integer = 0 To _cclei
                If 状态.DecodeBase64 Then
                    状态.Table.Columns.Add(_Split1(_计数器).替换("-", "+", True).替换("_", "/", True).Base64解码(Encoding.UTF8))
                Else
                    状态.Table.Columns.Add(_Split1(_计数器))
                End If
            Next

            ' The row section ends at the first ]]}. For the example above it is {[1,2]}. With two
            ' rows it is {[1,2]},{[3,4]}, which loses its outer braces and splits on "},{" into
            ' [1,2] and [3,4]. Those chunks go with 状态.OnCell to 遍历.
            ZENRILIN.神扩展.神扩展.遍历(Of String)(CType(S.提取中间文本(",""D"":[", "]]}", "", False).移除({""",", "["}).Trim(状态.Quote).Trim({"{"c, "}"c}).分割("},{", True), ICollection(Of String)), AddressOf 状态.OnCell)
            Return 状态.Table
        End Function

        ''' <summary>
        ''' Writes a message to the debug output (what DebugView shows).
        ''' </summary>
        Private Shared Sub DbgView监视0层(消息 As String, 标题 As String, 分类 As String, 详情 As Object)
            Trace.WriteLine(消息)
        End Sub

        Friend NotInheritable Partial Class ParseOptions(Of T0 As Class)
            Public Key As String
            Public IsActive As Boolean
        End Class
    End Class

#End Region
End Class
End Namespace

' Reads Access database files through OLE DB and writes a grid's contents to a comma-separated
' text file. GetTableNames and LoadTable build the same connection string, and Ver picks the
' provider: Ace for 2010 or later, Jet below that. LoadTable first checks the requested name
' against the schema's table list and only then fills a DataTable. ExportTable works on its own
' and reads ColumnCount, Columns, RowCount and Rows from its argument late-bound. The two readers
' rethrow errors with a prefixed message, while ExportTable shows them in a message box.
Namespace ZENRILIN
Friend Class 数据库
    ''' <summary>
    ''' 获取指定数据库中的所有表名
    ''' </summary>
    Public Shared Function GetTableNames(ByVal 数据库名 As Object, ByVal Ver As Integer) As String()
        Dim tableArr() As String
        Try
            Dim oletable As DataTable
            Dim list As List(Of String)
            Dim oleConnect As OleDb.OleDbConnection
            Dim table As String
            Dim str1, str2 As String
            oletable = New DataTable
            list = New List(Of String)
            str1 = "Ace"
            str2 = ""
            ' For example, Ver 2007 gives "Provider=Jet.OLEDB.4.0;Data Source=…;Jet OLEDB:Database
            ' Password=" with nothing after the final equals sign.
            If Ver >= 2010 Then
                str1 = "Ace"
                str2 = "Ace"
            Else
                str1 = "Jet"
                str2 = ""
            End If
            oleConnect = New OleDb.OleDbConnection("Provider=" & str1 & ".OLEDB.4.0;Data Source=" & CStr(数据库名) & ";Jet OLEDB:Database Password=" & str2)
            Using oleConnect
                oleConnect.Open()
                ' Passing Nothing as the restriction array asks for the Tables schema without
                ' filtering, so each row the provider reports is visited.
                oletable = oleConnect.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, Nothing)
                For Each row As DataRow In oletable.Rows
                    table = CStr(row.Item("TABLE_NAME"))
                    ' An empty name is skipped.
                    If table.Length <> 0 Then
                        ' Each kept name is added as it is.
                        list.Add(table)
                    End If
                Next
                oleConnect.Close()
            End Using
            tableArr = list.ToArray
        Catch ex As Exception
            ' Only the message text of the original exception is carried over; it is not attached
            ' as InnerException.
            Throw New Exception("获取所有表名发生错误." & vbCrLf & ex.Message)
        End Try
        ' This line is reached only when the Try block completed, so tableArr has been assigned.
        Return tableArr
    End Function
    ''' <summary>
    ''' 获取整张表.
    ''' </summary>
    Public Shared Function LoadTable(ByVal 数据库名 As Object, ByVal Ver As Integer, ByVal 表名 As Object) As DataTable
        Dim 表 As DataTable
        Try
            Dim 表1 As DataTable
            Dim con As OleDb.OleDbConnection
            Dim str1, str2, str3 As String
            Dim Finsh As Boolean
            表1 = New DataTable
            str1 = "Ace"
            str2 = ""
            If Ver < 2010 Then
                str1 = "Jet"
                str2 = ""
            Else
                str1 = "Ace"
                str2 = "Ace"
            End If
            str3 = "Provider=" & str1 & ".OLEDB.4.0;Data Source=" & CStr(数据库名) & ";Jet OLEDB:Database Password=" & str2
            con = New OleDb.OleDbConnection(str3)
            con.Open()
            表1 = con.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, Nothing)
            Finsh = False
            For Each row As DataRow In 表1.Rows
                ' The comparison is case-insensitive, so "orders" matches a table listed as
                ' "Orders".
                If UCase(CStr(row.Item("TABLE_NAME"))) = UCase(CStr(表名)) Then
                    Finsh = True
                    Exit For
                End If
            Next
            ' This exception is caught by the method's own Catch block, so the caller sees the
            ' prefix followed by the not-found message.
            If Not Finsh Then
                con.Close()
                Throw New Exception("指定表不存在:" & CStr(表名))
            End If
            表1 = Nothing
            表1 = New DataTable
            ' The adapter is given the connection string rather than con, so it opens and closes
            ' its own connection for the Fill.
            Dim da As New OleDb.OleDbDataAdapter("select * from " & CStr(表名), str3)
            da.Fill(表1)
            con.Close()
            表 = 表1
        Catch ex As Exception
            Throw New Exception("获取所有表名发生错误." & vbCrLf & ex.Message)
        End Try
        Return 表
    End Function
    ''' <summary>
    ''' 将表格的列标题和各行单元格内容写入指定文件
    ''' </summary>
    Public Shared Sub ExportTable(ByVal 表格 As Object, ByVal 文件名 As Object)
        Dim text As New System.Text.StringBuilder
        Dim str1, str2 As String
        Dim i, n, X, num1, num2, rowMax As Integer
        str1 = ""
        Try
            ' The header line is the HeaderText values joined by commas with no quoting; headers A
            ' and B give "A,B".
            num1 = 表格.ColumnCount - 1
            For i = 0 To num1
                If i > 0 Then
                    str1 = str1 & ","
                End If
                str1 = str1 & 表格.Columns(i).HeaderText
            Next
            text.AppendLine(str1)
            rowMax = 表格.RowCount - 1
            For n = 0 To rowMax
                str2 = ""
                num2 = 表格.ColumnCount - 1
                For X = 0 To num2
                    If X > 0 Then
                        str2 = str2 & ","
                    End If
                    ' A cell that is Nothing or empty adds an empty field, and any other value is
                    ' trimmed, so cells " x " and Nothing produce "x,".
                    If 表格.Rows(n).Cells(X).Value IsNot Nothing AndAlso CStr(表格.Rows(n).Cells(X).Value) <> "" Then
                        str2 = str2 & Trim(CStr(表格.Rows(n).Cells(X).Value))
                    Else
                        str2 = str2 & ""
                    End If
                Next
                text.AppendLine(str2)
            Next
            ' Code page 0 asks the framework for the system default encoding.
            IO.File.WriteAllText(CStr(文件名), text.ToString, System.Text.Encoding.GetEncoding(0))
        Catch ex As Exception
            ' The error is only displayed and not rethrown, so the caller cannot tell whether the
            ' file was written.
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
End Namespace

Imports System.Data.SqlClient

Namespace TY
Public Module TYSQL数据库
    ''' <summary>
    ''' Holds the connection that 连接SQL数据库 sets and every other method here uses. Until that call it
    ''' is Nothing, and 断开数据库连接 or 检测连接状态 would throw.
    ''' </summary>
    Dim mySQL As SqlConnection


    ''' <summary>
    ''' 删除数据库内的行
    ''' </summary>
    ''' <returns></returns>
    Public Function 删除(表名 As String, 删除条件 As String) As Boolean
        Try
            Dim myDeleCom As New SqlCommand("Delete From " & 表名 & " Where " & 删除条件, mySQL)
            Dim I As Integer = myDeleCom.ExecuteNonQuery()
            ' True only if the delete removed one or more rows. Zero matches and exceptions both
            ' come back as False.
            If I > 0 Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 修改一行的值
    ''' </summary>
    ''' <param name="表名">数据库内的表哲名</param>
    ''' <param name="修改条件">"ID=4"</param>
    ''' <param name="修改指令">"职业='道士',性别='女'"</param>
    ''' <returns></returns>
    Public Function 修改(表名 As String, 修改条件 As String, 修改指令 As String) As Boolean
        Try
            ' The set list and condition are inserted verbatim, e.g. ("T","ID=4","职业='道士'") gives
            ' "Update T set 职业='道士' Where ID=4".
            Dim MyUpdateCom As New SqlCommand("Update " & 表名 & " set " & 修改指令 & " Where " & 修改条件, mySQL)
            Dim I As Integer = MyUpdateCom.ExecuteNonQuery()
            If I > 0 Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 新增一行
    ''' </summary>
    ''' <param name="表名"></param>
    ''' <param name="字段"></param>
    ''' <param name="新增值">"id,名字,性别,年龄,职业","NEWID()|'小明'|'女'|16|'法师'"</param>
    ''' <returns></returns>
    Public Function 新增(表名 As String, 字段 As String, 新增值 As String) As Boolean
        Try
            Dim myCom As New SqlCommand("insert into " & 表名 & "(" & 字段 & ") Values (" & 新增值 & ")", mySQL)
            Dim I As Integer = myCom.ExecuteNonQuery()
            ' One inserted row is enough for True. A column/value mismatch throws and is turned
            ' into False.
            If I > 0 Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    Public Function 连接SQL数据库(数据库IP As String, 数据库名 As String, 账户名 As String, 密码 As String) As Boolean
        Try
            mySQL = New SqlConnection
            ' Builds a SQL Server login from the account name and password. Data Source takes the
            ' server address exactly as passed.
            mySQL.ConnectionString = "Data Source=" & 数据库IP & ";Initial Catalog=" & 数据库名 & ";User ID=" & 账户名 & ";Password=" & 密码
            mySQL.Open()
            ' Checks the state after Open, so the result reflects whether the connection actually
            ' ended up open.
            If 检测连接状态() = True Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    Public Function 查询(表名 As String, 被查字段名 As String, 查询条件 As String)
        Dim MyCommand As New SqlCommand("select " & 被查字段名 & " from " & 表名 & " where " & 查询条件)
        MyCommand.Connection = mySQL
        MyCommand.CommandTimeout = 15
        Dim 查询结果 As Object = MyCommand.ExecuteScalar() '要返回字符型model纯值请使用该语句
        ' An empty result set gives Nothing, returned as "". Otherwise the raw first-column value
        ' is returned as an Object, including DBNull for a NULL.
        If TypeName(查询结果) = "Nothing" Then
            Return ""
        Else
            Return 查询结果
        End If
    End Function

    Public Function 查询EX(表名 As String, 被查字段名 As String, 查询条件 As String) As String
        Dim 返回值 As String = ""
        ' String.Format yields the same text as plain joining, e.g. ("名字","T","ID=4") gives
        ' "select 名字 from T where ID=4".
        Dim MyCommand As New SqlCommand(String.Format("select {0} from {1} where {2}", 被查字段名, 表名, 查询条件))
        MyCommand.Connection = mySQL
        MyCommand.CommandTimeout = 15
        Dim MyReader = MyCommand.ExecuteReader() '要返回DataSet结果集请使用该语句
        ' Produces "|" after every value and "#" after every row, e.g. "5|x|#". An empty result
        ' stays "".
        While MyReader.Read()
            For i0 As Integer = 0 To MyReader.FieldCount() - 1
                返回值 &= MyReader.GetValue(i0) & "|"
            Next
            返回值 += "#"
        End While
        查询EX = 返回值
        MyReader.Close()
    End Function

    Public Sub 断开数据库连接()
        ' Only closes the connection. 检测连接状态 then reports False until 连接SQL数据库 opens a new one.
        mySQL.Close()
    End Sub

    Public Function 检测连接状态() As Boolean
        If mySQL.State = ConnectionState.Open Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
End Namespace

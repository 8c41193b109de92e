' Reads process details from the WMI Win32_Process class and turns the last Win32 error code into
' a 系统错误信息 object. The three methods share no state and can be called in any order.
Imports System.Runtime.InteropServices
Namespace ZENRILIN
Partial Public Class 系统信息
    ''' <summary>
    ''' 获取指定进程用户名
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    Public Shared Function 获取指定进程用户名(p As Process) As String

        Dim objSelectQuery As New Management.SelectQuery("select * from Win32_Process where ProcessId=" & p.Id)
        Dim objSearch As New Management.ManagementObjectSearcher(objSelectQuery)
        Try
            For Each obj As Management.ManagementObject In objSearch.Get
                Dim elArr As Management.ManagementBaseObject = Nothing
                ' GetOwner returns an out-parameter object whose "User" field holds the owner
                ' name. If several rows match, the last one wins.
                elArr = obj.InvokeMethod("GetOwner", elArr, Nothing)
                获取指定进程用户名 = CStr(elArr("User")) & vbNullString
            Next
        Catch ex As Exception
        End Try
        ' Gives Nothing when no process matches or when the query or GetOwner throws.
        Return 获取指定进程用户名
    End Function
    ''' <summary>
    ''' 获取WIN32应用程序错误信息
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function 捕捉Win32错误信息() As 系统错误信息
        Dim r1 As Integer = 0
        捕捉Win32错误信息 = Nothing
        ' Gives the code left by the latest P/Invoke call that sets the last error, so call this
        ' right after that call. A code of 0 gives Nothing.
        r1 = Marshal.GetLastWin32Error()
        If r1 <> 0 Then
            捕捉Win32错误信息 = New 系统信息.系统错误信息 With {.ErrorCode = r1, .ErrorMessage = (New System.ComponentModel.Win32Exception(r1)).Message()}
        End If

        Return 捕捉Win32错误信息
    End Function

    ''' <summary>
    ''' 获取指定进程的命令行参数
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function 获取指定进程的命令行参数(进程名称 As String) As String()
        Dim al As New List(Of String)
        ' Escapes backslashes and single quotes for the WQL string literal, so a'b.exe becomes
        ' a\'b.exe.
        Dim d6 As String = "select * from Win32_Process Where Name='" & Replace(Replace(进程名称, "\", "\\"), "'", "\'") & "'"

        Dim q As New Management.ManagementObjectSearcher(d6)
        '执行选择命令
        Try
            For Each o As Management.ManagementObject In q.Get
                ' Adds one entry for each process with that name. An entry may be Nothing when WMI
                ' reports no command line.
                al.Add(CStr(o.Item("CommandLine")))
            Next
        Finally
        End Try
        Return al.ToArray
    End Function

End Class
End Namespace

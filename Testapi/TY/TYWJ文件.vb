' Wraps common file, folder, registry and INI chores for Windows behind flat helpers, most of
' which catch every exception and report failure as False or an empty string instead of throwing.
' The .NET helpers use System.IO, the My.Computer objects and the registry. The late-bound helpers
' use the Scripting.FileSystemObject and WMI COM objects, and their Sub forms let errors reach the
' caller. INI access goes through the two kernel32 profile functions declared at the top. The
' recursive file walk is a private iterator that 遍历所有文件名X drains into an array. The append and
' rewrite helpers call 返回文件路径目录 to get the folder to create before writing.
Imports System.IO
Imports System.Text
Namespace TY
Public Module TYWJ文件
    ''' <summary>
    ''' The ANSI "A" entry points are used, so section, key and value strings are marshalled as ANSI
    ''' text rather than Unicode.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Unlike 遍历目录下所有文件名, this descends into every subdirectory through Search. A missing or
    ''' unreadable root yields an empty array, because Search swallows the error.
    ''' </summary>
    Public Function 遍历所有文件名X(ByVal 目录 As String, Optional ByVal 文件类型 As String = "*.*") As String()
        Dim 遍历文件集合 = Search(New DirectoryInfo(目录), 文件类型)
        Dim 文件列表 As New List(Of String)
        For Each baseFile In 遍历文件集合
            文件列表.Add(baseFile.FullName)
        Next
        Return 文件列表.ToArray()
    End Function
    Public Function 读取指定行内容(ByVal 文件路径 As String, ByVal 要读取的行数 As Integer, ByVal 编码类型 As Encoding) As String
        ' Zero or negative line numbers return empty without opening the file.
        If 要读取的行数 < 1 Then Return ""
        Dim fs As New FileStream(文件路径, FileMode.Open)
        Dim 当前字节 As Integer = -1
        Dim 当前行数 As Integer = 1
        Dim tmpBackData As New List(Of Byte)
        Do
            当前字节 = fs.ReadByte()
            If 当前字节 > -1 Then
                If 当前字节 = 10 Then
                    当前行数 += 1
                End If
                If 当前行数 = 要读取的行数 Then
                    tmpBackData.Add(CByte(当前字节))
                ElseIf 当前行数 > 要读取的行数 Then
                    If 要读取的行数 > 1 Then
                        tmpBackData.RemoveAt(0)
                    End If
                    tmpBackData.RemoveAt(tmpBackData.Count - 1)
                    fs.Dispose()
                    Return 编码类型.GetString(tmpBackData.ToArray())
                End If
            Else
                ' End of file reached while collecting the last line: only its leading LF is
                ' removed, since no terminator follows it.
                If tmpBackData.Count > 0 Then
                    If 要读取的行数 > 1 Then
                        tmpBackData.RemoveAt(0)
                    End If
                    fs.Dispose()
                    Return 编码类型.GetString(tmpBackData.ToArray())
                Else
                    ' The requested line is past the end of the file.
                    fs.Dispose()
                    Return ""
                End If
            End If
        Loop
    End Function
    Public Function 删除注册表子项(ByVal 项名 As String) As Boolean
        Try
            ' DeleteSubKey throws when the key is missing or still has subkeys, and both cases
            ' come back as False.
            My.Computer.Registry.CurrentUser.DeleteSubKey(项名)
            Return True
        Catch

            Return False
        End Try
    End Function
    Public Function 读取注册项值(ByVal 项名 As String, ByVal 文件名 As String, Optional 主目录 As String = "HKEY_CURRENT_USER\") As String
        Try
            ' The path is 主目录 concatenated with 项名. If the key does not exist, GetValue gives
            ' Nothing rather than "", and "" is only returned when an exception is thrown.
            Return My.Computer.Registry.GetValue(主目录 + 项名, 文件名, Nothing)
        Catch
            Return ""
        End Try
    End Function
    Public Function 写入注册表项值(ByVal 项名 As String, ByVal 文件名 As String, ByVal 值 As String, Optional 主目录 As String = "HKEY_CURRENT_USER\") As Boolean
        Try
            ' The key is always created under HKEY_CURRENT_USER, whatever 主目录 says; only SetValue
            ' below uses 主目录.
            My.Computer.Registry.CurrentUser.CreateSubKey(项名)
            My.Computer.Registry.SetValue(主目录 + 项名, 文件名, 值)
            Return True
        Catch

            Return False
        End Try
    End Function
    Public Function 获取当前目录() As String
        Try
            Return My.Computer.FileSystem.CurrentDirectory
        Catch

            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Only the top directory is listed. On failure 返回数组 keeps whatever it held before the call.
    ''' </summary>
    Public Function 遍历目录下所有文件名(ByVal 目录路径 As String, ByRef 返回数组 As String(), Optional 文件类型 As String = "*.*") As Boolean
        Try
            返回数组 = Directory.GetFiles(目录路径, 文件类型)
            Return True
        Catch

            Return False
        End Try
    End Function
    Public Function 向文件尾追加文本(路径 As String, 内容 As String) As Boolean
        If TYWJJ文件夹.判断文件夹是否存在(路径) = False Then
            Try
                ' 返回文件路径目录 gives the parent folder with a trailing backslash, for example
                ' "C:\a\b.txt" becomes "C:\a\".
                My.Computer.FileSystem.CreateDirectory(TYWJ文件.返回文件路径目录(路径))
                File.AppendAllText(路径, 内容)
                Return True
            Catch

                Return False
            End Try
        Else
            Try
                File.AppendAllText(路径, 内容)
                Return True
            Catch

                Return False
            End Try
        End If
    End Function
    Public Function 向文件尾追加文本(路径 As String, 内容 As String, ByVal 枚举编码 As Encoding) As Boolean
        If TYWJJ文件夹.判断文件夹是否存在(路径) = False Then
            Try
                My.Computer.FileSystem.CreateDirectory(TYWJ文件.返回文件路径目录(路径))
                File.AppendAllText(路径, 内容, 枚举编码)
                Return True
            Catch

                Return False
            End Try
        Else
            Try
                File.AppendAllText(路径, 内容, 枚举编码)
                Return True
            Catch

                Return False
            End Try
        End If
    End Function
    Public Function 复制文件(ByVal 原文件路径 As String, ByVal 目标路径 As String, Optional ByVal 是否覆盖 As Boolean = True) As Boolean
        Try
            File.Copy(原文件路径, 目标路径, 是否覆盖)
            Return True
        Catch

            Return False
        End Try
    End Function
    ''' <summary>
    ''' Counts CR bytes plus one, so "a\r\nb" gives 2 and an empty file gives 1. This differs from
    ''' 读取指定行内容, which counts LF bytes.
    ''' </summary>
    Public Function 读取文件总行数(ByVal 文件路径 As String) As Integer
        Dim fs As New FileStream(文件路径, FileMode.Open)
        Dim 当前字节 As Integer = -1
        Dim 当前行数 As Integer = 1
        Do
            当前字节 = fs.ReadByte()
            If 当前字节 > -1 Then
                If 当前字节 = 13 Then
                    当前行数 += 1
                End If
            Else
                fs.Close()
                fs.Dispose()
                Return 当前行数
            End If
        Loop
    End Function
    Public Function 返回文件名称(ByVal 路径 As String) As String
        Try
            '调用函数返回文件名
            Return Path.GetFileNameWithoutExtension(路径)
        Catch

            Return ""
        End Try
    End Function

    Public Function 返回文件后缀(ByVal 路径 As String) As String
        Try
            '调用函数返回文件的后缀名
            Return Path.GetExtension(路径)
        Catch

            Return ""
        End Try
    End Function

    Public Function 返回文件名与后缀名(ByVal 路径 As String) As String
        Try
            '调用函数返回文件的文件名与后缀名
            Return Path.GetFileName(路径)
        Catch

            Return ""
        End Try
    End Function

    Public Function 返回文件路径目录(ByVal 路径 As String) As String '此功能别写成获取当前目录
        Try
            '获取文件路径，不带文件名
            Return Path.GetDirectoryName(路径) + "\"
        Catch

            Return ""

        End Try
    End Function
    Public Function 判断文件是否存在(ByVal 路径 As String) As Boolean
        Try
            Return My.Computer.FileSystem.FileExists(路径)
        Catch

            Return False
        End Try
    End Function
    Public Function 读二进制文件(ByVal 路径 As String, ByRef 返回Byte As Byte()) As Boolean
        Try
            返回Byte = My.Computer.FileSystem.ReadAllBytes(路径)
            Return True
        Catch

            Return False
        End Try
    End Function

    ''' <summary>
    ''' The third argument is WriteAllBytes' append flag, so True appends to an existing file and
    ''' the default False replaces its contents.
    ''' </summary>
    Public Function 写二进制文件(ByVal 路径 As String, ByVal 二进制数组 As Byte(), Optional ByVal 是否覆盖创建 As Boolean = False) As Boolean
        Try
            My.Computer.FileSystem.WriteAllBytes(路径, 二进制数组, 是否覆盖创建)
            Return True
        Catch

            Return False
        End Try
    End Function
    Public Function 移动文件(ByVal 原文件路径 As String, ByVal 目标路径 As String) As Boolean
        Try
            ' File.Move throws when the target already exists, so that case returns False.
            File.Move(原文件路径, 目标路径)
            Return True
        Catch

            Return False
        End Try
    End Function
    Public Function 重写文件内容(ByVal 路径 As String, ByVal 内容 As String) As Boolean
        If TYWJJ文件夹.判断文件夹是否存在(路径) = False Then
            If TYWJJ文件夹.创建文件夹(TYWJ文件.返回文件路径目录(路径)) = False Then Return False
        End If
        Try
            Dim writer As New StreamWriter(路径, False)
            ' WriteLine adds a line terminator after 内容, so writing "x" leaves "x" plus CRLF in
            ' the file.
            writer.WriteLine(内容)
            writer.Flush()
            writer.Close()
            Return True
        Catch

            Return False
        End Try
    End Function
    ''' <summary>
    ''' ReadAllText without an encoding honours a byte order mark and otherwise reads the file as
    ''' UTF-8.
    ''' </summary>
    Public Function 读文本内容(ByVal 路径 As String) As String
        If 判断文件是否存在(路径) Then
            Try
                Return File.ReadAllText(路径)
            Catch ex As Exception
                Return ""
            End Try
        Else
            Return ""
        End If
    End Function
    Public Function 读文本内容(ByVal 路径 As String, ByVal 指定编码 As Encoding) As String
        If 判断文件是否存在(路径) Then
            Try
                Return File.ReadAllText(路径, 指定编码)
            Catch ex As Exception
                Return ""
            End Try
        Else
            Return ""
        End If
    End Function
    Public Function 文件重命名(ByVal 文件路径 As String, ByVal 新文件名 As String) As Boolean
        Try
            ' RenameFile takes only the new name, without a folder, whereas 重命名文件 takes a full
            ' destination path.
            My.Computer.FileSystem.RenameFile(文件路径, 新文件名)
            Return True
        Catch

            Return False
        End Try
    End Function
    Public Function 读文本指定行(ByVal 文件名 As String, ByVal 读取行号 As Integer) As String
        Dim 行内容 As String = ""
        Dim i As Object
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        If objFSO.FileExists(文件名) Then
            Try
                ' Mode 1 opens the file for reading. A line number of 1 or less skips nothing and
                ' returns the first line.
                Dim objFile1 = objFSO.openTextFile(文件名, 1, False)
                For i = 1 To 读取行号 - 1
                    If Not objFile1.AtEndOfStream Then objFile1.SkipLine()
                Next
                行内容 = objFile1.ReadLine()
                objFile1.close()
            Catch
            End Try
        End If
        Return 行内容
    End Function
    Public Sub 删文本指定行(ByVal 文件名, ByVal 删除行号)
        Dim 文件内容 As String = ""
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        Dim objFile1 = objFSO.OpenTextFile(文件名, 1)
        Do While Not objFile1.AtEndOfStream
            Dim s = objFile1.Readline
            ' After Readline, Line already points at the next line, so Line - 1 is the number of
            ' the line just read. A line number of 0 drops every line and leaves the file empty.
            If 删除行号 = objFile1.Line - 1 Or 删除行号 = 0 Then
                文件内容 = 文件内容
            Else
                文件内容 = 文件内容 & s & vbCrLf
            End If
        Loop
        objFile1.Close()
        ' Mode 2 opens the file for writing and truncates it. Each kept line was given a CRLF, so
        ' the rewritten file always ends with one unless it is empty.
        Dim objFile2 = objFSO.OpenTextFile(文件名, 2)
        objFile2.Write(文件内容)
        objFile2.Close()
    End Sub
    Public Sub 换文本指定行(ByVal 文件名, ByVal 替换行号, ByVal 替换内容)
        Dim 文件内容 As String = ""
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        Dim objFile1 = objFSO.OpenTextFile(文件名, 1)
        Do While Not objFile1.AtEndOfStream
            Dim s = objFile1.Readline
            ' A line number of 0 replaces every line with 替换内容, and a number past the last line
            ' changes nothing.
            If 替换行号 = objFile1.Line - 1 Or 替换行号 = 0 Then
                文件内容 = 文件内容 & 替换内容 & vbCrLf
            Else
                文件内容 = 文件内容 & s & vbCrLf
            End If
        Loop
        objFile1.Close()
        Dim objFile2 = objFSO.OpenTextFile(文件名, 2)
        objFile2.Write(文件内容)
        objFile2.Close()
    End Sub
    Public Sub 写文本指定行(ByVal 文件名, ByVal 写入行号, ByVal 写入内容)
        Dim 文件内容 As String = ""
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        Dim objFile1 = objFSO.OpenTextFile(文件名, 1)
        Do While Not objFile1.AtEndOfStream
            Dim s = objFile1.Readline
            If 写入行号 = objFile1.Line - 1 Or 写入行号 = 0 Then
                文件内容 = 文件内容 & 写入内容 & vbCrLf & s & vbCrLf
            Else
                文件内容 = 文件内容 & s & vbCrLf
            End If
        Loop
        objFile1.Close()
        Dim objFile2 = objFSO.OpenTextFile(文件名, 2)
        objFile2.Write(文件内容)
        objFile2.Close()
    End Sub
    Public Sub 写文本内容(ByVal 文件路径, ByVal 写入文本)
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        ' Mode 8 appends, and True creates the file when it is missing.
        Dim objFile = objFSO.OpenTextFile(文件路径, 8, True)
        objFile.Write(写入文本 & vbCrLf)
        objFile.Close()
    End Sub
    Public Sub 重命名文件(ByVal 文件名, ByVal 新文件名)
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        objFSO.MoveFile(文件名, 新文件名)
    End Sub
    Public Function 获取文件属性(ByVal 文件名)
        Dim 返回值 As String = ""
        Dim 返回属性
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        If objFSO.FileExists(文件名) Then
            Dim objFile = objFSO.GetFile(文件名)
            返回值 = 返回值 & "创建日期：" & objFile.DateCreated & vbCrLf
            返回值 = 返回值 & "访问日期：" & objFile.DateLastAccessed & vbCrLf
            返回值 = 返回值 & "修改日期：" & objFile.DateLastModified & vbCrLf
            返回值 = 返回值 & "文件名称：" & objFile.Name & vbCrLf
            返回值 = 返回值 & "所在盘符：" & objFile.Drive & vbCrLf
            返回值 = 返回值 & "所在目录：" & objFile.ParentFolder & vbCrLf
            返回值 = 返回值 & "文件路径：" & objFile.Path & vbCrLf
            返回值 = 返回值 & "MS-DOS文件名：" & objFile.ShortName & vbCrLf
            返回值 = 返回值 & "MS-DOS文件路径：" & objFile.ShortPath & vbCrLf
            返回值 = 返回值 & "文件大小：" & objFile.Size & "字节" & vbCrLf
            返回值 = 返回值 & "文件类型：" & objFile.Type & vbCrLf
            ' Only exact attribute values match; a read-only archived file has 1+32=33 and falls
            ' to Case Else, shown as "未知属性(33)". A missing file returns "".
            Select Case objFile.Attributes
                Case 0
                    返回属性 = "没有属性(0)"
                Case 1
                    返回属性 = "只读文件(1)"
                Case 2
                    返回属性 = "隐藏文件(2)"
                Case 4
                    返回属性 = "系统文件(4)"
                Case 32
                    返回属性 = "存盘文件(32)"
                Case 64
                    返回属性 = "快捷方式(64)"
                Case 2048
                    返回属性 = "压缩文件(2048)"
                Case Else
                    返回属性 = "未知属性(" & objFile.Attributes & ")"
            End Select
            返回值 = 返回值 & "文件属性：" & 返回属性
        End If
        获取文件属性 = 返回值
    End Function
    Public Sub 创建文件(ByVal 文件名)
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        Dim objFile = objFSO.CreateTextFile(文件名)
    End Sub
    Public Sub 复制文件夹(ByVal 源文件夹, ByVal 新文件夹, ByVal 是否覆盖)
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        objFSO.copyfolder(源文件夹, 新文件夹, 是否覆盖)
    End Sub
    Public Sub 删除文件(ByVal 文件名, ByVal 是否删除只读文件)
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        ' The second argument forces deletion of read-only files. Unlike the Boolean helpers,
        ' errors propagate to the caller.
        objFSO.deletefile(文件名, 是否删除只读文件)
    End Sub
    Public Sub 删除文件夹(ByVal 文件夹名, ByVal 是否删除只读文件)
        Dim objFSO = CreateObject("Scripting.FileSystemObject")
        objFSO.deletefolder(文件夹名, 是否删除只读文件)
    End Sub
    Public Function 移动文件夹(ByVal 源文件夹 As String, ByVal 移动到 As String) As Boolean
        Try
            Dim objFSO = CreateObject("Scripting.FileSystemObject")
            objFSO.movefolder(源文件夹, 移动到)
            Return True
        Catch
            Return False
        End Try
    End Function
    Public Function 遍历指定文件路径(ByVal 文件名, ByVal 后缀名)
        Dim 返回值 As String = ""
        Dim objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\.\root\cimv2")
        ' FileName in CIM_DataFile is the name without its extension, and Extension has no leading
        ' dot. Backslashes and quotes are escaped for the WQL string literal, and matching full
        ' paths are joined with LF, each followed by one.
        Dim objItems = objWMIService.ExecQuery("Select * from CIM_DataFile where FileName = '" & Replace(Replace(CStr(文件名), "\", "\\"), "'", "\'") & "' and Extension = '" & Replace(Replace(CStr(后缀名), "\", "\\"), "'", "\'") & "'")
        For Each objItem In objItems
            返回值 = 返回值 & objItem.Name & vbLf
        Next
        遍历指定文件路径 = 返回值
    End Function
    Public Function 遍历指定类型文件路径(ByVal 后缀名)
        Dim 返回值 As Object = ""
        Dim objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\.\root\cimv2")
        ' With no drive or path condition, the query matches files across every drive WMI reports.
        Dim objItems = objWMIService.ExecQuery("Select * from CIM_DataFile where Extension = '" & Replace(Replace(CStr(后缀名), "\", "\\"), "'", "\'") & "'")
        For Each objItem In objItems
            返回值 = 返回值 & objItem.Name & vbLf
        Next
        遍历指定类型文件路径 = 返回值
    End Function
    Public Sub 写入ini(ByVal 小节名, ByVal 键值名, ByVal 内容, ByVal 路径)
        ' The API's return value is ignored, so a failed write is silent.
        Call WritePrivateProfileString(小节名, 键值名, 内容, 路径)
    End Sub
    Public Function 读取ini(ByVal 小节名, ByVal 键值名, ByVal 路径) As String
        Try
            Dim 返回值 As String = ""
            返回值 = LSet(返回值, 256)
            Call GetPrivateProfileString(小节名, 键值名, "", 返回值, Len(返回值), 路径)
            ' If no null is found, InStr gives 0 and Left(…, -1) throws, which the Catch turns
            ' into "".
            Return Left(返回值, InStr(返回值, Chr(0)) - 1)
        Catch
            Return ""
        End Try
    End Function
    Public Function 遍历ini小节名(ByVal 路径)
        Dim fso = CreateObject("scripting.filesystemobject")
        ' The True argument creates an empty file when the path does not exist, which then yields
        ' no section names.
        Dim ts = fso.opentextfile(路径, 1, True)
        Dim c = ts.readall
        Dim cs As Object = Split(c, vbCrLf)
        Dim 小节名 As Object = ""
        Dim 判断 As Object = 1
        Dim i As Object
        For i = 0 To UBound(cs)
            ' Only lines that both start with "[" and end with "]" count. Each name is followed by
            ' "|#", so "[a]\r\nk=1\r\n[b]" gives "a|#b|#".
            If Left(cs(i), 1) = "[" And Right(cs(i), 1) = "]" And 判断 = 1 Then
                小节名 = Mid(cs(i), 2, Len(cs(i)) - 2) & "|#"
                判断 = 2
            ElseIf Left(cs(i), 1) = "[" And Right(cs(i), 1) = "]" And 判断 > 1 Then
                小节名 = 小节名 & Mid(cs(i), 2, Len(cs(i)) - 2) & "|#"
            End If
        Next
        遍历ini小节名 = 小节名
    End Function

    ''' <summary>
    ''' Depth-first and lazy: a folder's matching files are yielded before its subfolders are
    ''' searched. An exception such as access denied silently ends that folder's walk, while the
    ''' caller's loop carries on with the next sibling folder.
    ''' </summary>
    Private Iterator Function Search(ByVal dir As DirectoryInfo, ByVal pattern As String) As IEnumerable(Of FileInfo)
        Try
            ' 遍历文件
            For Each file As FileInfo In dir.EnumerateFiles(pattern)
                Yield file
            Next

            ' 遍历文件夹
            For Each subDir In dir.EnumerateDirectories()
                For Each file As FileInfo In Search(subDir, pattern)
                    Yield file
                Next
            Next
        Catch
        End Try
    End Function

End Module
End Namespace

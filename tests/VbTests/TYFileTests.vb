Imports System.IO
Imports Testapi.TY

''' <summary>TY helper modules for disks, folders and files: TYQDQ驱动器, TYWJJ文件夹, TYWJ文件.</summary>
Public Class TYFileTests
    ''' <summary>
    ''' Each test gets its own folder under the temp path, so tests never share files.
    ''' </summary>
    Private Shared Function NewTempDir() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "ty-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    <Fact>
    Public Sub Drive_facts_of_the_disk_that_holds_the_temp_folder()
        ' Both the partition name and its root are expected to equal Path.GetPathRoot of the temp
        ' path.
        Dim p = Path.GetTempPath(), root = Path.GetPathRoot(p)
        Assert.Equal(root, 获取分区名称(p))
        Assert.Equal(root, 获取分区根目录(p))
        Assert.True(获取分区是否存在(p))
        Assert.NotEqual("", 获取文件系统名称(p))
        Assert.NotEqual("", 获取分区类型(p))
        Dim total = 获取分区总空间大小G(p)
        Assert.True(total > 0)
        ' Free space must lie between 0 and the total size.
        Assert.InRange(获取分区可用空间大小G(p), 0, total)
        ' An empty path gives -1 instead of a size.
        Assert.Equal(-1, 获取分区总空间大小G(""))
    End Sub

    <Fact>
    Public Sub Folders_are_created_with_their_parents_and_listed_by_name()
        Dim dir = NewTempDir(), p = Path.Combine(dir, "a", "b")
        Assert.False(判断文件夹是否存在(p))
        ' Creating a\b also creates a, which did not exist yet.
        Assert.True(创建文件夹(p))
        Assert.True(判断文件夹是否存在(p))
        Dim names As String() = Nothing
        Assert.True(遍历文件夹名(dir, names))
        ' Only the direct children are listed: "a" without "b".
        Assert.Equal({"a"}, names)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub Files_are_written_appended_read_by_line_copied_moved_renamed_and_listed()
        Dim dir = NewTempDir(), p = Path.Combine(dir, "sub", "a.txt")
        Assert.True(重写文件内容(p, "one")) ' also creates the folder
        Assert.True(向文件尾追加文本(p, "two" & vbCrLf & "three" & vbCrLf))
        ' The rewritten text ends with Environment.NewLine, while the appended text is written
        ' exactly as given.
        Assert.Equal("one" & Environment.NewLine & "two" & vbCrLf & "three" & vbCrLf, 读文本内容(p))
        Assert.Equal("two", 读取指定行内容(p, 2, Text.Encoding.UTF8))
        ' Three holds where Environment.NewLine is a bare LF: only the two appended CRLFs count.
        Assert.Equal(3, 读取文件总行数(p)) ' counts CR bytes plus one
        Assert.True(复制文件(p, Path.Combine(dir, "b.txt")))
        ' The copy b.txt is moved into sub and then renamed to c.txt, leaving a.txt and c.txt
        ' there.
        Assert.True(移动文件(Path.Combine(dir, "b.txt"), Path.Combine(dir, "sub", "b.txt")))
        Assert.True(文件重命名(Path.Combine(dir, "sub", "b.txt"), "c.txt"))
        Dim files As String() = Nothing
        Assert.True(遍历目录下所有文件名(Path.Combine(dir, "sub"), files, "*.txt"))
        ' The listing holds full paths in no fixed order, so they are reduced to names and sorted.
        Assert.Equal({"a.txt", "c.txt"}, files.Select(AddressOf 返回文件名与后缀名).OrderBy(Function(f) f))
        ' Both files sit in sub, so the count of 2 shows this listing descends into subfolders.
        Assert.Equal(2, 遍历所有文件名X(dir).Length)
        Assert.True(判断文件是否存在(Path.Combine(dir, "sub", "c.txt")))
        ' The folder part comes back with a trailing backslash.
        Assert.Equal({"a", ".txt", Path.Combine(dir, "sub") & "\"}, {返回文件名称(p), 返回文件后缀(p), 返回文件路径目录(p)})
        Assert.Equal(Environment.CurrentDirectory, 获取当前目录())
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub Binary_file_read_gives_the_caller_the_bytes_written_and_appended()
        Dim dir = NewTempDir(), p = Path.Combine(dir, "b.bin"), bytes As Byte() = Nothing
        Assert.True(写二进制文件(p, {1, 2, 3}))
        ' The first write creates the file with three bytes; the appending write adds a fourth.
        Assert.True(写二进制文件(p, {4}, True)) ' True appends
        Assert.True(读二进制文件(p, bytes))
        Assert.Equal(New Byte() {1, 2, 3, 4}, bytes)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub Registry_value_under_HKCU_is_written_read_and_its_key_deleted()
        Const key = "Software\TestapiTYTests"
        Assert.True(写入注册表项值(key, "名", "值1"))
        Assert.Equal("值1", 读取注册项值(key, "名"))
        Assert.True(删除注册表子项(key))
        ' Once the key is deleted, reading the value gives Nothing.
        Assert.Null(读取注册项值(key, "名"))
    End Sub

    <Fact>
    Public Sub FSO_edits_lines_reads_attributes_and_copies_moves_and_deletes_folders()
        Dim dir = NewTempDir(), p = Path.Combine(dir, "t.txt")
        创建文件(p)
        For Each s In {"a", "b", "c"}
            写文本内容(p, s)
        Next
        Assert.Equal("b", 读文本指定行(p, 2))
        换文本指定行(p, 2, "B")
        写文本指定行(p, 1, "0")
        删文本指定行(p, 4)
        Assert.Equal("0" & vbCrLf & "a" & vbCrLf & "B" & vbCrLf, File.ReadAllText(p))
        Assert.Contains("文件名称：t.txt" & vbCrLf, 获取文件属性(p))
        ' Nine bytes are three one-character lines, each followed by CRLF.
        Assert.Contains("文件大小：9字节", 获取文件属性(p))
        重命名文件(p, Path.Combine(dir, "s.ini"))
        File.WriteAllText(Path.Combine(dir, "s.ini"), "[a]" & vbCrLf & "k=1" & vbCrLf & "[b]")
        ' Each section name is followed by "|#", giving "a|#b|#".
        Assert.Equal("a|#b|#", 遍历ini小节名(Path.Combine(dir, "s.ini")))
        复制文件夹(dir, dir & "-copy", True)
        Assert.True(移动文件夹(dir & "-copy", dir & "-moved"))
        删除文件(Path.Combine(dir & "-moved", "s.ini"), True)
        ' After its only file is deleted, the moved copy is empty.
        Assert.Empty(Directory.GetFileSystemEntries(dir & "-moved"))
        删除文件夹(dir & "-moved", True)
        Assert.False(Directory.Exists(dir & "-moved"))
        ' The original folder is left unchanged by the copy and is removed here.
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub FSO_line_edit_keeps_the_lines_after_an_empty_one()
        Dim dir = NewTempDir(), p = Path.Combine(dir, "t.txt")
        File.WriteAllText(p, "a" & vbCrLf & vbCrLf & "b" & vbCrLf & "c" & vbCrLf)
        Assert.Equal("b", 读文本指定行(p, 3))
        删文本指定行(p, 4)
        Assert.Equal("a" & vbCrLf & vbCrLf & "b" & vbCrLf, File.ReadAllText(p))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub WMI_DataFile_search_finds_files_by_name_and_by_extension()
        Dim dir = NewTempDir()
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
        ' The apostrophe in one name and the upper-case extension in a subfolder test quoting in
        ' the search and extension matching without regard to case.
        Dim a = Path.Combine(dir, "it's.tyq"), b = Path.Combine(dir, "sub", "other.TYQ")
        File.WriteAllText(a, "")
        File.WriteAllText(b, "")
        ' The environment variable points the search at the test folder, and the Finally resets it
        ' so later code does not see it.
        Environment.SetEnvironmentVariable("WMI_DATAFILE_ROOTS", dir)
        Try
            ' Each found path is followed by a LF.
            Assert.Equal(a & vbLf, 遍历指定文件路径("it's", "tyq"))
            ' The order of the found paths is not fixed, so both sides are compared sorted.
            Assert.Equal({a, b}, CStr(遍历指定类型文件路径("tyq")).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).OrderBy(Function(f) f))
        Finally
            Environment.SetEnvironmentVariable("WMI_DATAFILE_ROOTS", Nothing)
        End Try
        Directory.Delete(dir, True)
    End Sub
End Class

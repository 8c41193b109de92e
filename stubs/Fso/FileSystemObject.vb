' Stand-in for the Windows Scripting Runtime's Scripting.FileSystemObject (a COM component; there is no COM here).
' CreateObject("Scripting.FileSystemObject") reaches this class through its ProgId. It holds only the members the
' program's TY\TYWJ文件 module calls, and does the work on this machine's files.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject
    Public Function FileExists(path As String) As Boolean
        Return File.Exists(path)
    End Function

    ''' <summary>Mode 1 reads, 2 writes (clears the file), 8 appends; format -1 is Unicode, else the system text.</summary>
    Public Function OpenTextFile(path As String, Optional iomode As Integer = 1, Optional create As Boolean = False, Optional format As Integer = 0) As TextStream
        If Not create AndAlso Not File.Exists(path) Then Throw New FileNotFoundException("File not found", path)
        Return New TextStream(path, iomode, format)
    End Function

    Public Function CreateTextFile(path As String, Optional overwrite As Boolean = True, Optional unicode As Boolean = False) As TextStream
        If Not overwrite AndAlso File.Exists(path) Then Throw New IOException("File already exists: " & path)
        Return New TextStream(path, 2, If(unicode, -1, 0))
    End Function

    Public Function GetFile(path As String) As FsoFile
        If Not File.Exists(path) Then Throw New FileNotFoundException("File not found", path)
        Return New FsoFile(New FileInfo(path))
    End Function

    Public Sub MoveFile(source As String, destination As String)
        File.Move(source, Into(source, destination))
    End Sub

    Public Sub DeleteFile(filespec As String, Optional force As Boolean = False)
        For Each f In Matches(filespec, False)
            If Not force AndAlso (File.GetAttributes(f) And FileAttributes.ReadOnly) <> 0 Then Throw New UnauthorizedAccessException("Permission denied: " & f)
            File.SetAttributes(f, FileAttributes.Normal)
            File.Delete(f)
        Next
    End Sub

    Public Sub DeleteFolder(folderspec As String, Optional force As Boolean = False)
        For Each d In Matches(folderspec, True)
            Directory.Delete(d, True)
        Next
    End Sub

    Public Sub CopyFolder(source As String, destination As String, Optional overwrite As Boolean = True)
        CopyTree(New DirectoryInfo(source), Into(source, destination), overwrite)
    End Sub

    Public Sub MoveFolder(source As String, destination As String)
        Directory.Move(source, Into(source, destination))
    End Sub

    ''' <summary>A destination that ends in a path separator names the folder to put the source in.</summary>
    Private Shared Function Into(source As String, destination As String) As String
        If destination.EndsWith("\") OrElse destination.EndsWith("/") Then Return Path.Combine(destination, Path.GetFileName(source.TrimEnd("\"c, "/"c)))
        Return destination
    End Function

    ''' <summary>The last part of a spec may hold wildcards; no match raises an error.</summary>
    Private Shared Function Matches(spec As String, folders As Boolean) As String()
        Dim dir = Path.GetDirectoryName(spec), name = Path.GetFileName(spec)
        If dir = "" Then dir = "."
        Dim found = If(folders, Directory.GetDirectories(dir, name), Directory.GetFiles(dir, name))
        If found.Length = 0 Then Throw New FileNotFoundException("Path not found", spec)
        Return found
    End Function

    Private Shared Sub CopyTree(source As DirectoryInfo, target As String, overwrite As Boolean)
        Directory.CreateDirectory(target)
        For Each f In source.GetFiles()
            f.CopyTo(Path.Combine(target, f.Name), overwrite)
        Next
        For Each d In source.GetDirectories()
            CopyTree(d, Path.Combine(target, d.Name), overwrite)
        Next
    End Sub
End Class

''' <summary>The TextStream of an opened text file: reads from the text loaded at open, or writes to the file.</summary>
Public Class TextStream
    Private ReadOnly text As String
    Private ReadOnly writer As StreamWriter
    Private pos As Integer
    Private lineNo As Integer = 1

    Friend Sub New(path As String, iomode As Integer, format As Integer)
        Dim enc As System.Text.Encoding = If(format = -1, System.Text.Encoding.Unicode, New System.Text.UTF8Encoding(False))
        If iomode = 1 Then
            If Not File.Exists(path) Then File.WriteAllText(path, "")
            text = File.ReadAllText(path, enc)
        Else
            ' Shared, as a stream the caller never closes must not lock the file.
            writer = New StreamWriter(New FileStream(path, If(iomode = 8, FileMode.Append, FileMode.Create), FileAccess.Write, FileShare.ReadWrite Or FileShare.Delete), enc)
        End If
    End Sub

    Public ReadOnly Property Line As Integer
        Get
            Return lineNo
        End Get
    End Property

    ''' <summary>True just before a line break or at the end of the file.</summary>
    Public ReadOnly Property AtEndOfLine As Boolean
        Get
            Return pos >= text.Length OrElse text(pos) = vbCr OrElse text(pos) = vbLf
        End Get
    End Property

    Public ReadOnly Property AtEndOfStream As Boolean
        Get
            Return pos >= text.Length
        End Get
    End Property

    Public Function ReadLine() As String
        If AtEndOfStream Then Throw New EndOfStreamException("Input past end of file")
        Dim e = text.IndexOf(vbLf, pos)
        If e < 0 Then e = text.Length
        Dim s = text.Substring(pos, e - pos).TrimEnd(ChrW(13))
        pos = Math.Min(e + 1, text.Length)
        If e < text.Length Then lineNo += 1
        Return s
    End Function

    Public Sub SkipLine()
        ReadLine()
    End Sub

    Public Function ReadAll() As String
        Dim s = text.Substring(pos)
        pos = text.Length
        Return s
    End Function

    Public Sub Write(s As String)
        writer.Write(s)
    End Sub

    Public Sub Close()
        If writer IsNot Nothing Then writer.Close()
    End Sub
End Class

''' <summary>The File object of GetFile; Drive and ParentFolder give their paths.</summary>
Public Class FsoFile
    Private ReadOnly info As FileInfo

    Friend Sub New(info As FileInfo)
        Me.info = info
    End Sub

    Public ReadOnly Property DateCreated As Date
        Get
            Return info.CreationTime
        End Get
    End Property
    Public ReadOnly Property DateLastAccessed As Date
        Get
            Return info.LastAccessTime
        End Get
    End Property
    Public ReadOnly Property DateLastModified As Date
        Get
            Return info.LastWriteTime
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            Return info.Name
        End Get
    End Property
    Public ReadOnly Property Drive As String
        Get
            Return IO.Path.GetPathRoot(info.FullName)
        End Get
    End Property
    Public ReadOnly Property ParentFolder As String
        Get
            Return info.DirectoryName
        End Get
    End Property
    Public ReadOnly Property Path As String
        Get
            Return info.FullName
        End Get
    End Property
    ''' <summary>This file system keeps no 8.3 names, so the short name is the name.</summary>
    Public ReadOnly Property ShortName As String
        Get
            Return info.Name
        End Get
    End Property
    Public ReadOnly Property ShortPath As String
        Get
            Return info.FullName
        End Get
    End Property
    Public ReadOnly Property Size As Long
        Get
            Return info.Length
        End Get
    End Property
    ''' <summary>No file types are registered here: "EXT File", as for an unregistered type.</summary>
    Public ReadOnly Property [Type] As String
        Get
            Return (info.Extension.TrimStart("."c).ToUpperInvariant() & " File").Trim()
        End Get
    End Property
    ''' <summary>The FSO flags: read-only 1, hidden 2, system 4, archive 32, alias 1024, compressed 2048.</summary>
    Public ReadOnly Property Attributes As Integer
        Get
            Return CInt(info.Attributes) And (1 Or 2 Or 4 Or 32 Or 1024 Or 2048)
        End Get
    End Property
End Class

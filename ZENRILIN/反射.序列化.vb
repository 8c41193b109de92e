Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Public Class 反射

    Partial Public Class 序列化

        ''' <summary> 通过文件反序列化对象(需确保序列化文件存在) </summary>
        ''' <param name="FilePath">序列化文件路径与文件名</param>
        Public Overloads Function 反序列化(ByVal FilePath As String) As Object
            ' The whole file is read into memory and passed to BinaryFormatter. When the hex check
            ' below matches, the bytes up to and including the position 查找位置 reports for a zero
            ' byte are dropped first; otherwise all bytes are deserialized.
            Try
                ' Only "\" counts as a folder separator here. The folder is created even though
                ' this method only reads, and FileMode.Open below still throws if the file itself
                ' is missing.
                If FilePath.Contains("\") Then '如果文件路径包含上层文件夹,则确保文件夹存在
                    If Not IO.Directory.Exists(FilePath.Substring(0, FilePath.LastIndexOf("\"))) Then
                        IO.Directory.CreateDirectory(FilePath.Substring(0, FilePath.LastIndexOf("\")))
                    End If
                End If
                Dim Formater As System.Runtime.Serialization.IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter '创建格式化类
                ' FileShare.None keeps other readers and writers out until the file is closed.
                Dim file As New IO.FileStream(FilePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                ' The upper bound is Length - 1, so an empty file gives a zero-length array. A
                ' file longer than Integer.MaxValue makes CInt throw.
                Dim BtData(CInt(file.Length - 1)) As Byte '将整个文件读取到字节数组
                file.Read(BtData, 0, BtData.Length)
                file.Close() '关闭文件
                Dim MSdata As New List(Of Byte)
                ' The bytes from 提取 are turned into two-digit hex text and compared as a string.
                If 神扩展.神扩展.提取(Of Byte)(BtData, 5UI).ToArray.到文本("X2") = "2D" Then
                    Dim location As Integer = 神扩展.神扩展.查找位置(Of Byte)(BtData, Function(x) x = 0)(0) + 1
                    MSdata.AddRange(New ArraySegment(Of Byte)(BtData, location, BtData.Length - location))
                ElseIf 神扩展.神扩展.提取(Of Byte)(BtData, 5UI).ToArray.到文本("X2") = "2D" Then
                    Dim location As Integer = 神扩展.神扩展.查找位置(Of Byte)(BtData, Function(x) x = 0)(0) + 1
                    MSdata.AddRange(New ArraySegment(Of Byte)(BtData, location, BtData.Length - location).ToArray.获取Byte数组)
                Else
                    ' Data that does not match the check goes to the formatter unchanged.
                    MSdata.AddRange(BtData)
                End If
                Dim msm As New IO.MemoryStream(MSdata.ToArray)
                反序列化 = Formater.Deserialize(msm)
                file.Close()
            Catch ex As Exception
                调试.信息框(ex.获取报错(), "", "反序列化报错", Nothing)
                ' The message box is shown before rethrowing, so callers still get the exception.
                Throw ex
            End Try
        End Function
        ''' <summary> 将流反序列化为对像 </summary>
        ''' <param name="Strm">待反序列化的流</param>
        Public Overloads Function 反序列化(Strm As IO.Stream) As Object
            Try
                ' The stream must support Length, and reading begins at its current position, so
                ' it should be at the start.
                Dim obytes(CInt(Strm.Length - 1)) As Byte
                Strm.Read(obytes, 0, obytes.Length)
                ' The caller's stream is closed here even on success, so it cannot be reused
                ' afterwards.
                Strm.Close()
                Dim MSdata As New List(Of Byte)
                If 神扩展.神扩展.提取(Of Byte)(obytes, 5UI).ToArray.到文本("X2") = "2D" Then
                    Dim location As Integer = 神扩展.神扩展.查找位置(Of Byte)(obytes, Function(x) x = 0)(0) + 1
                    MSdata.AddRange(New ArraySegment(Of Byte)(obytes, location, obytes.Length - location))
                ElseIf 神扩展.神扩展.提取(Of Byte)(obytes, 5UI).ToArray.到文本("X2") = "2D" Then
                    Dim location As Integer = 神扩展.神扩展.查找位置(Of Byte)(obytes, Function(x) x = 0)(0) + 1
                    MSdata.AddRange(New ArraySegment(Of Byte)(obytes, location, obytes.Length - location).ToArray.获取Byte数组)
                Else
                    MSdata.AddRange(obytes)
                End If
                Dim MSM As New IO.MemoryStream(MSdata.ToArray)
                反序列化 = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(MSM)
                MSM.Close()
                Return 反序列化
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Byte-array overload, the reverse of 序列化对象. Null and empty input return Nothing instead
        ''' of throwing.
        ''' </summary>
        Public Overloads Function 反序列化(bts As Byte()) As Object

            Try
                If bts Is Nothing Then
                    Return Nothing
                End If
                If bts.Length = 0 Then Return Nothing
                Dim Formater As System.Runtime.Serialization.IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter '创建格式化类

                Dim MSdata As New List(Of Byte)
                If 神扩展.神扩展.提取(Of Byte)(bts, 5UI).ToArray.到文本("X2") = "2D" Then
                    Dim location As Integer = 神扩展.神扩展.查找位置(Of Byte)(bts, Function(x) x = 0)(0) + 1
                    MSdata.AddRange(New ArraySegment(Of Byte)(bts, location, bts.Length - location))
                ElseIf 神扩展.神扩展.提取(Of Byte)(bts, 5UI).ToArray.到文本("X2") = "2D" Then
                    Dim location As Integer = 神扩展.神扩展.查找位置(Of Byte)(bts, Function(x) x = 0)(0) + 1
                    MSdata.AddRange(New ArraySegment(Of Byte)(bts, location, bts.Length - location).ToArray.获取Byte数组)
                Else
                    MSdata.AddRange(bts)
                End If
                Dim msm As New IO.MemoryStream(MSdata.ToArray)
                反序列化 = Formater.Deserialize(msm)
                msm.Close()
            Catch ex As Exception
                ' Unlike the file overload, errors are written to the console rather than shown in
                ' a dialog, then rethrown.
                Console.WriteLine(ex.获取报错() & "反序列化报错" & ex.StackTrace)
                Throw ex
            End Try
        End Function

    End Class
    ''' <summary>
    ''' 序列化成XML
    ''' </summary>
    Partial Public Class XML序列化
        Public Sub 序列化(FilePath As String, Obj As Object)
            Try
                ' The serializer is built from the runtime type, so a null Obj throws here and
                ' reaches the wrapper below.
                Dim myXmlSerializer As New System.Xml.Serialization.XmlSerializer(Obj.GetType)
                ' As in 反序列化, only "\" paths get their parent folder created.
                If FilePath.Contains("\") Then '如果文件路径包含上层文件夹则待写入,否则直接写入
                    If Not IO.Directory.Exists(FilePath.Substring(0, FilePath.LastIndexOf("\"))) Then
                        IO.Directory.CreateDirectory(FilePath.Substring(0, FilePath.LastIndexOf("\")))
                    End If
                End If
                ' FileMode.Create replaces any existing file, so a failure during Serialize can
                ' leave a truncated file.
                Using fs As New IO.FileStream(FilePath, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
                    ' UTF-8 is passed explicitly, so the written bytes are UTF-8 whatever the
                    ' system default encoding is.
                    Using sw As New IO.StreamWriter(fs, System.Text.Encoding.UTF8) '使用UTF-8编码
                        myXmlSerializer.Serialize(sw, Obj) '序列化并写入
                        sw.Close()
                    End Using
                    fs.Close() '关闭文件
                End Using
            Catch ex As Exception
                ' Only the text from 获取报错 is kept; the original exception type and inner exception
                ' do not reach the caller.
                Throw New Exception(ex.获取报错)
            End Try
        End Sub
    End Class

End Class
End Namespace

' Converts objects to and from XML with XmlSerializer, using streams, files, byte arrays and
' strings, and turns objects into JSON text with JavaScriptSerializer. The XML writers build the
' serializer from the object's runtime type and write UTF-8 through a StreamWriter. They either
' close the caller's stream or return the buffered bytes decoded as a string. The readers build
' the serializer from a Type the caller passes in, and they close whatever stream they read from,
' including one the caller passed in. JSON output can have its date tokens rewritten: the text is
' held in a ParseOptions helper's Key while each regex match is handed to that helper's 替换日期.
Imports System.IO
Imports System.Text
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization
Imports ZENRILIN.字符串.字符串
Imports ZENRILIN.神扩展.神扩展

Namespace ZENRILIN
Partial Public Class 反射

#Region "序列化"

#Region "XML序列化"

    ''' <summary>
    ''' XML序列化
    ''' </summary>
    Partial Public Class XML序列化

#Region "序列化"

        ''' <summary>
        ''' 以XML序列化方式,将对象信息输出到一个流
        ''' </summary>
        ''' <param name="stm">目标流</param>
        ''' <param name="Obj">对象实例</param>
        Public Sub 序列化(ByRef stm As Stream, Obj As Object)
            ' If Obj is Nothing, Obj.GetType throws before anything is written, and the exception
            ' is rethrown to the caller.
            Try
                ' The serializer is keyed on the runtime type, so a derived instance is written
                ' with its own root element and members, not those of the declared parameter type.
                Dim xmlSerializer As XmlSerializer = New XmlSerializer(Obj.GetType)
                ' Create a new stream writer that writes the XML 
                ' to the stream.
                Dim streamWriter As StreamWriter = New StreamWriter(stm, Encoding.UTF8)
                ' Serialize the object and close the stream.
                xmlSerializer.Serialize(streamWriter, Obj)
                ' Closing the writer flushes its buffered text into stm and, by StreamWriter's
                ' default, also closes stm. The caller's stream cannot be read or rewound after
                ' this call, even though it is passed ByRef.
                streamWriter.Close()
                stm.Close()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' 以XML序列化方式,将对象信息输出到MemoryStream
        ''' </summary>
        ''' <param name="Obj"></param>
        ''' <returns></returns>
        Public Function 序列化(Obj As Object) As String
            Try
                Dim xmlSerializer As XmlSerializer = New XmlSerializer(Obj.GetType)
                ' Create a new stream writer that writes the XML 
                ' to the stream.
                Dim stm As MemoryStream = New MemoryStream
                ' Encoding.UTF8 writes a byte order mark, so the bytes start with the preamble,
                ' and GetString keeps it as a leading U+FEFF character in the returned string.
                Dim streamWriter As StreamWriter = New StreamWriter(stm, Encoding.UTF8)
                ' Serialize the object and close the stream.
                xmlSerializer.Serialize(streamWriter, Obj)

                Dim sBts() As Byte
                Dim Str As String
                ' The writer must be closed, which flushes it, before ToArray or the buffered XML
                ' would be missing. MemoryStream.ToArray still works after the stream is closed,
                ' and the second Close is a no-op.
                streamWriter.Close()
                sBts = stm.ToArray
                streamWriter.Close()
                stm.Close()
                ' Create the new encoding.
                Str = Encoding.UTF8.GetString(sBts)
                Return Str
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' 以XML序列化方式,将对象信息输出到MemoryStream,并转换为特定编码的字符串
        ''' </summary>
        ''' <param name="Obj"></param>
        ''' <returns></returns>
        Public Function 序列化(Obj As Object, 编码 As Encoding) As String
            Try
                Dim xmlSerializer As XmlSerializer = New XmlSerializer(Obj.GetType)
                ' Create a new stream writer that writes the XML 
                ' to the stream.
                Dim stm As MemoryStream = New MemoryStream
                ' The writer always produces UTF-8. 编码 is applied only when the collected bytes
                ' are turned back into text.
                Dim streamWriter As StreamWriter = New StreamWriter(stm, Encoding.UTF8)
                ' Serialize the object and close the stream.
                xmlSerializer.Serialize(streamWriter, Obj)

                Dim sBts() As Byte
                sBts = stm.ToArray
                streamWriter.Close()
                stm.Close()
                ' Create the new encoding.
                Return 编码.GetString(sBts)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "反序列化"

        ''' <summary>
        ''' XML反序列化,将通过Serialize以XML序列化方式存储的的一个文件反序列化为一个指定类型的对象,,默认编码为UTF-8
        ''' </summary>
        ''' <param name="FilePath">文件路径</param>
        ''' <param name="类型">对象类型</param>
        ''' <returns>序列化后的对象</returns>
        Public Function 反序列化(ByVal FilePath As String, 类型 As Type) As Object
            ' Create the new encoding.
            Try
                Dim xmlSerializer As XmlSerializer = New XmlSerializer(类型)
                ' When the path contains the literal text "<XML>", the part before its last
                ' occurrence is created as a directory. For example, "D:\data<XML>x" creates
                ' "D:\data".
                If FilePath.Contains("<XML>") AndAlso Not Directory.Exists(FilePath.Substring(0, FilePath.LastIndexOf("<XML>"))) Then
                    Directory.CreateDirectory(FilePath.Substring(0, FilePath.LastIndexOf("<XML>")))
                End If
                ' FileMode.Open requires the file to exist, or FileNotFoundException is rethrown.
                ' FileShare.None makes other opens of the file fail while it is being read.
                Using S As Stream = New FileStream(FilePath, FileMode.Open, FileAccess.Read, FileShare.None)
                    反序列化 = xmlSerializer.Deserialize(S)
                    S.Close()
                End Using
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' XML反序列化,将通过Serialize以XML序列化方式存储的一个流反序列化为一个指定类型的对象,,默认编码为UTF-8
        ''' </summary>
        ''' <param name="stm">流</param>
        ''' <param name="类型">对象类型</param>
        ''' <returns>返回序列化后的对象</returns>
        Public Function 反序列化(stm As Stream, 类型 As Type) As Object
            Try
                ' The XML reader detects the encoding from the byte order mark or the XML
                ' declaration. The caller's stream is closed only after successful
                ' deserialization; if Deserialize throws, the stream stays open.
                Dim O As Object = New XmlSerializer(类型).Deserialize(stm)
                stm.Close()
                反序列化 = O
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' XML反序列化,将通过Serialize以XML序列化方式存储的一个字节数组反序列化为一个指定类型的对象,,默认编码为UTF-8
        ''' </summary>
        ''' <param name="bts">序列化的对象的字节数组</param>
        ''' <param name="类型">对象类型</param>
        ''' <returns>序列化后的对象</returns>
        Public Function 反序列化(bts() As Byte, 类型 As Type) As Object
            Try
                ' A null or zero-length array returns Nothing without constructing a serializer,
                ' so the caller cannot tell empty input from a serialized Nothing.
                If bts Is Nothing Then
                    Return Nothing
                ElseIf bts.Length = 0 Then
                    Return Nothing
                Else
                    Dim xmlSerializer As XmlSerializer = New XmlSerializer(类型)
                    Dim Mem As MemoryStream = New MemoryStream(bts)
                    Dim O As Object = xmlSerializer.Deserialize(Mem)
                    Mem.Close()
                    Return O
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' XML反序列化,将通过Serialize以XML序列化方式存储的的一个文件反序列化为一个指定类型的对象
        ''' </summary>
        ''' <param name="FilePath">文件路径</param>
        ''' <param name="类型">对象类型</param>
        ''' <param name="编码">转换为字符串时采用的编码</param>
        ''' <returns>序列化后的对象</returns>
        Public Function 反序列化(ByVal FilePath As String, 类型 As Type, 编码 As Encoding) As Object
            ' Create the new encoding.
            Try
                Dim xmlSerializer As XmlSerializer = New XmlSerializer(类型)
                Using S As Stream = New FileStream(FilePath, FileMode.Open, FileAccess.Read, FileShare.None)
                    ' StreamReader still honours a byte order mark over 编码, so 编码 only decides how
                    ' files without a BOM are read.
                    Dim Stm As StreamReader = New StreamReader(S, 编码)
                    反序列化 = xmlSerializer.Deserialize(Stm)
                    Stm.Close()
                    S.Close()
                End Using
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' XML反序列化,将通过Serialize以XML序列化方式存储的一个流反序列化为一个指定类型的对象
        ''' </summary>
        ''' <param name="stm">流</param>
        ''' <param name="类型">对象类型</param>
        ''' <param name="编码">转换为字符串时采用的编码</param>
        ''' <returns>返回序列化后的对象</returns>
        Public Function 反序列化(stm As Stream, 类型 As Type, 编码 As Encoding) As Object
            Try
                Dim xmlSerializer As XmlSerializer = New XmlSerializer(类型)
                ' Closing the reader also closes stm, so the later stm.Close has no further
                ' effect. On an exception neither is closed.
                Dim reader As StreamReader = New StreamReader(stm, 编码)
                反序列化 = xmlSerializer.Deserialize(reader)
                reader.Close()
                stm.Close()
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' XML反序列化,将通过Serialize以XML序列化方式存储的一个字节数组反序列化为一个指定类型的对象
        ''' </summary>
        ''' <param name="bts">序列化的对象的字节数组</param>
        ''' <param name="类型"></param>
        ''' <param name="编码">转换为字符串时采用的编码</param>
        ''' <returns>序列化后的对象</returns>
        Public Function 反序列化(bts() As Byte, 类型 As Type, 编码 As Encoding) As Object
            Try
                If bts Is Nothing Then
                    Return Nothing
                ElseIf bts.Length = 0 Then
                    Return Nothing
                Else
                    Dim xmlSerializer As XmlSerializer = New XmlSerializer(类型)
                    Dim Mem As MemoryStream = New MemoryStream(bts)
                    ' Mem wraps bts without copying, and the reader decodes it with 编码 unless a
                    ' byte order mark says otherwise.
                    Dim Stm As StreamReader = New StreamReader(Mem, 编码)
                    反序列化 = xmlSerializer.Deserialize(Stm)
                    Stm.Close()
                    Mem.Close()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

    End Class

#End Region

#Region "Json序列化"

    ''' <summary>
    ''' 支持JSON与CLR对象序列化
    ''' </summary>
    ''' <remarks>
    ''' 以JSON对Action调用的时候参数必须是Object类型，JSON序列化为对象的时候，
    ''' 字典类型的Json串转换为字典类对象的时候，Key必须是String类型的,Value可以是object类型的,
    ''' 不可以直接反序列化为强类型对象，如:
    ''' {"id":null,"tit":"aaaa","content":"阿打算大师的vv是116666666","now":new Date(-ms)}
    ''' </remarks>
    Partial Public Class Json序列化

        ''' <summary>
        ''' 不要擅自创建本类的实例
        ''' </summary>
        Public Sub New()
        End Sub

#Region "序列化"


        ''' <summary>
        ''' 将对象转换为Json文本
        ''' </summary>
        ''' <param name="obj">需要序列化为JSON文本的对象</param>
        ''' <param name="日期类型转换为常规字符串格式">是否将Date类型转换为常规字符串格式</param>
        ''' <param name="转换后的日期字符串包含毫秒部分">转换后的日期字符串是否包含毫秒部分</param>
        Public Shared Function 序列化(Of T As Class)(obj As T, Optional 日期类型转换为常规字符串格式 As Boolean = True, Optional 转换后的日期字符串包含毫秒部分 As Boolean = True) As String
            ' T is constrained to reference types, so value types cannot be passed directly. The
            ' helper carries the millisecond flag in IsActive and holds the JSON text in Key, so
            ' the per-match callback can edit that text in place.
            Dim MemberInfo As New ParseOptions(Of T) With {.IsActive = 转换后的日期字符串包含毫秒部分}
            Dim JSS As New JavaScriptSerializer
            ' Without this, JavaScriptSerializer's default limit of 2097152 characters makes
            ' Serialize throw InvalidOperationException on large objects.
            JSS.MaxJsonLength = Integer.MaxValue
            ' JavaScriptSerializer writes each DateTime as a string containing
            ' \/Date(milliseconds)\/, with the backslashes present in the output text.
            MemberInfo.Key = JSS.Serialize(obj)

            ' The pattern matches the escaped backslash-slash form, and its non-greedy Date group
            ' stops at the first ")", so two dates in one string are matched separately. When the
            ' flag is False, the raw \/Date(...)\/ tokens are returned unchanged.
            If 日期类型转换为常规字符串格式 Then
                '将日期串 \/Date(12389172687)\/ 转换为  "2015-04-18 16:13:18"
                RegexMatches(MemberInfo.Key, "\\/Date\((?<Date>.+?)\)\\/", "Date", "", False).遍历(AddressOf MemberInfo.替换日期)
            End If

            序列化 = MemberInfo.Key
        End Function

#End Region

    End Class

#End Region


#End Region

End Class
End Namespace

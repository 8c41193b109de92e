' Extension helpers that answer reflection questions about fields, properties, methods and types,
' plus generic wrappers that serialize and deserialize objects through 反射.序列化 (the DS format) or
' 反射.XML序列化, to files or to byte arrays and strings. The field and property helpers look at the
' member's declared type and reuse the Type helpers. The "DS格式2" writers put a plain marker, the
' caller's header text and a zero byte before the payload, which may be GZip-compressed. Failures
' are handled differently per method: some show a dialog, one writes to the console, the two
' header-writing methods rethrow, and every deserializer returns Nothing.
Imports System.Runtime.CompilerServices
Imports ZENRILIN.反射
Imports System.Runtime.InteropServices
Imports System.Text
Imports ZENRILIN.DS_Math
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Net.NetworkInformation
Imports Microsoft.Win32
Imports ZENRILIN.数据存储
Imports ZENRILIN.反射.发射
Imports ZENRILIN.反射.设计
Imports ZENRILIN.反射.信息
Imports ZENRILIN.Win32
Imports ZENRILIN.内存
Imports System.Security.Cryptography
Imports ZENRILIN.数据库
Imports System.Drawing


Namespace ZENRILIN.神扩展
    Partial Module 神扩展

#Region "Reflection2"

        <Extension>
        Public Function 可在程序集外访问(Obj As FieldInfo) As Boolean
            ' Visibility here comes from the field's type, not from the field's own access
            ' modifier, so a private field of a public type reports True.
            Return Obj.FieldType.可在程序集外访问
        End Function
        <Extension>
        Public Function 取值(Obj As PropertyInfo, 要从中取值的实例 As Object) As Object
            ' Nothing is passed as the index arguments, so this only works for non-indexed
            ' properties; an indexer makes GetValue throw.
            Return Obj.GetValue(要从中取值的实例, Nothing)
        End Function
        <Extension>
        Public Function 类型(Obj As PropertyInfo) As Type
            Return Obj.PropertyType
        End Function
        <Extension>
        Public Function 名称(Obj As PropertyInfo) As String
            Return Obj.Name
        End Function
        <Extension>
        Public Function 是枚举(Obj As PropertyInfo) As Boolean
            ' Like the other PropertyInfo helpers below, this describes the property's type rather
            ' than the property itself. For example, 是公开的 reports whether the property type is
            ' public, not whether its getter is.
            Return Obj.类型.是枚举
        End Function
        <Extension>
        Public Function 是值(Obj As PropertyInfo) As Boolean
            Return Obj.类型.是值
        End Function
        <Extension>
        Public Function 是类(Obj As PropertyInfo) As Boolean
            Return Obj.类型.是类
        End Function
        <Extension>
        Public Function 是接口(Obj As PropertyInfo) As Boolean
            Return Obj.类型.是接口
        End Function
        <Extension>
        Public Function 是公开的(Obj As PropertyInfo) As Boolean
            Return Obj.类型.是公开的
        End Function
        <Extension>
        Public Function 是不公开的(Obj As PropertyInfo) As Boolean
            Return Obj.类型.是不公开的
        End Function
        <Extension>
        Public Function 是泛形(Obj As PropertyInfo) As Boolean
            Return Obj.类型.是泛形
        End Function
        <Extension>
        Public Function 是指针(Obj As PropertyInfo) As Boolean
            Return Obj.类型.是指针
        End Function
        <Extension>
        Public Function 可序列化(Obj As PropertyInfo) As Boolean
            Return Obj.类型.可序列化
        End Function
        <Extension>
        Public Function 可在程序集外访问(Obj As PropertyInfo) As Boolean
            Return Obj.类型.可在程序集外访问
        End Function
        <Extension>
        Public Function 是静态的(Obj As MethodInfo) As Boolean
            Return Obj.IsStatic
        End Function
        <Extension>
        Public Function 是公开的(Obj As MethodInfo) As Boolean
            Return Obj.IsPublic
        End Function
        <Extension>
        Public Function 是私有的(Obj As MethodInfo) As Boolean
            Return Obj.IsPrivate
        End Function
        <Extension>
        Public Function 是抽象方法(Obj As MethodInfo) As Boolean
            Return Obj.IsAbstract
        End Function
        <Extension>
        Public Function 是虚方法(Obj As MethodInfo) As Boolean
            Return Obj.IsVirtual
        End Function
        <Extension>
        Public Function 是枚举(Obj As Type) As Boolean
            Return Obj.IsEnum
        End Function
        <Extension>
        Public Function 是值(Obj As Type) As Boolean
            Return Obj.IsValueType
        End Function
        <Extension>
        Public Function 是类(Obj As Type) As Boolean
            Return Obj.IsClass
        End Function
        <Extension>
        Public Function 是接口(Obj As Type) As Boolean
            Return Obj.IsInterface
        End Function
        <Extension>
        Public Function 是公开的(Obj As Type) As Boolean
            Return Obj.IsPublic
        End Function
        <Extension>
        Public Function 是不公开的(Obj As Type) As Boolean
            ' For a nested type both IsPublic and IsNotPublic are False, so 是公开的 and 是不公开的 are not
            ' complements of each other.
            Return Obj.IsNotPublic
        End Function
        <Extension>
        Public Function 是泛形(Obj As Type) As Boolean
            Return Obj.IsGenericType
        End Function
        <Extension>
        Public Function 是指针(Obj As Type) As Boolean
            Return Obj.IsPointer
        End Function
        <Extension>
        Public Function 可序列化(Obj As Type) As Boolean
            Return Obj.IsSerializable
        End Function
        <Extension>
        Public Function 可在程序集外访问(Obj As Type) As Boolean
            ' IsVisible is True only when the type and every type enclosing it are public.
            Return Obj.IsVisible
        End Function
        <Extension>
        Public Function 返回类型(Obj As MethodInfo) As Type
            Return Obj.ReturnType
        End Function
#End Region

#Region "文件序列化"
        ''' <param name="文件路径">不能为文件夹,必须制定具体文件名</param>
        Public Function 序列化到文件_DS格式(Of T As Class)(D As T, 文件路径 As String)
            ' The function has no As clause, so it returns Object holding True or False. On
            ' failure the user sees a dialog and the caller gets False, not the exception.
            Try
                Call IO.File.WriteAllBytes(文件路径, (New 反射.序列化).序列化对象(D))
                Return True
            Catch ex As Exception
                Call MsgBox(ex.Message, , "错误")
                Return False
            End Try
        End Function
        ''' <param name="文件路径">不能为文件夹,必须制定具体文件名</param>
        Public Function 序列化到文件_DS格式2(Of T As Class)(D As T, 文件路径 As String, 文件头标识 As String, Optional 启用压缩 As Boolean = False)
            Try
                Select Case True
                    ' The header text "True" is rejected here when compression is
                    ' on, and again below whatever the compression setting. Either way the caller
                    ' gets an exception rather than False.
                    Case 启用压缩 AndAlso 文件头标识 = "True"
                        Throw New Exception("启用压缩的处理器,文件头标识不能为True")
                End Select
                Dim 序列化器 As New 反射.序列化
                Dim LS As New List(Of Byte)
                ' Layout with header "ABC" and no compression: the UTF-8 bytes of "HEADER_PLAIN"
                ' (12 bytes), then "ABC" (3 bytes), then one zero byte, so the payload starts at
                ' offset 16. With compression the marker is "HEADER_GZIP" (11 bytes).
                If Not (文件头标识 = "True") Then
                    LS.AddRange(Encoding.UTF8.GetBytes(If(启用压缩, "HEADER_GZIP", "HEADER_PLAIN")))
                    LS.AddRange(Encoding.UTF8.GetBytes(文件头标识))
                    ' No length is stored for the header, so the zero byte is the only thing that
                    ' separates the header text from the payload.
                    LS.Add(0)
                    Select Case 启用压缩
                        Case True
                            ' Only the serialized payload is compressed. The marker and header
                            ' text stay readable, so a reader can choose whether to decompress
                            ' before touching the payload.
                            LS.AddRange(GZip压缩_Byte数组(序列化器.序列化对象(D)))
                        Case False
                            LS.AddRange(序列化器.序列化对象(D))
                    End Select
                Else
                    Throw New Exception("文件头标识无效")
                End If
                ' The file is written in one call only after the whole buffer is built, so an
                ' exception earlier in the method leaves any existing file untouched.
                Call IO.File.WriteAllBytes(文件路径, LS.ToArray)
                Return True
            Catch ex As Exception
                ' Unlike the other file writers, errors reach the caller as exceptions, and the
                ' True return is only reached on success.
                Throw ex
            End Try
        End Function
        ''' <param name="文件路径">不能为文件夹,必须制定具体文件名</param>
        Public Function 序列化到文件_XML格式(Of T As Class)(D As T, 文件路径 As String)
            Try
                ' Failures go to the console and give False instead of showing a dialog.
                Call (New 反射.XML序列化).序列化(文件路径, D)
                Return True
            Catch ex As Exception
                Call Console.WriteLine(ex.Message)
                Return False
            End Try
        End Function
#End Region

#Region "内存序列化"
        ''' <summary>
        ''' Builds the same byte layout as 序列化到文件_DS格式2 but returns it instead of writing a file. A
        ''' header of "True" is rejected by throwing.
        ''' </summary>
        Public Function 序列化成Bytes数组_DS格式2(Of T As Class)(Obj As T, 文件头标识 As String, Optional 启用压缩 As Boolean = False) As Byte()
            Try
                Select Case True
                    Case 启用压缩 AndAlso 文件头标识 = "True"
                        Throw New Exception("启用压缩的处理器,文件头标识不能为True")
                End Select
                Dim 序列化器 As New 反射.序列化
                Dim LS As New List(Of Byte)
                If Not (文件头标识 = "True") Then
                    LS.AddRange(Encoding.UTF8.GetBytes(If(启用压缩, "HEADER_GZIP", "HEADER_PLAIN")))
                    LS.AddRange(Encoding.UTF8.GetBytes(文件头标识))
                    LS.Add(0)
                    Select Case 启用压缩
                        Case True
                            LS.AddRange(GZip压缩_Byte数组(序列化器.序列化对象(Obj)))
                        Case False
                            LS.AddRange(序列化器.序列化对象(Obj))
                    End Select
                Else
                    Throw New Exception("文件头标识无效")
                End If
                Return LS.ToArray
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Nothing comes back after the error dialog, so callers must check for it before using the
        ''' array.
        ''' </summary>
        Public Function 序列化成Bytes数组_DS格式(Of T As Class)(Obj As T) As Byte()
            Try
                Return (New 反射.序列化).序列化对象(Obj)
            Catch ex As Exception
                Call Interaction.MsgBox(ex.Message)
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' T is inferred from the Obj argument. The deserialized object is converted to T, and a
        ''' type mismatch raises a cast exception that the Catch also turns into Nothing. So Nothing
        ''' can mean unreadable bytes or the wrong type.
        ''' </summary>
        Public Function 从Byte数组反序列化_DS格式(Of T As Class)(Obj As T, Bytes As Byte()) As T
            Try
                Return (New 反射.序列化).反序列化(Bytes)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Public Function 反序列化_DS格式(Of T As Class)(Bytes As Byte()) As T
            Try
                Return (New 反射.序列化).反序列化(Bytes)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <param name="文件路径">不能为文件夹,必须制定具体文件名</param>
        Public Function 从文件路径反序列化_DS格式(文件路径 As String)
            Try
                Return (New 反射.序列化).反序列化(文件路径)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <param name="文件路径">不能为文件夹,必须制定具体文件名</param>
        Public Function 从文件路径反序列化_DS格式(Of T As Class)(文件路径 As String) As T
            Try
                Return (New 反射.序列化).反序列化(文件路径)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Public Function 序列化成XML字符串_XML格式(Of T As Class)(Obj As T) As String
            Try
                Return (New 反射.XML序列化).序列化(Obj)
            Catch ex As Exception
                Call MsgBox(ex.Message, , "错误")
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The string is turned into bytes with the caller's encoding before parsing. With no As
        ''' clause the result is Object, not T.
        ''' </summary>
        Public Function 从XML字符串反序列化_XML序列化格式(Of T As Class)(Obj As T, XML As String, 编码 As Encoding)
            Try
                Return (New 反射.XML序列化).反序列化(编码.GetBytes(XML), GetType(T))
            Catch
                Return Nothing
            End Try
        End Function
        ''' <param name="文件路径">不能为文件夹,必须制定具体文件名</param>
        Public Function 从文件路径反序列化_XML格式(Of T As Class)(Obj As T, 文件路径 As String)
            Try
                Return (New 反射.XML序列化).反序列化(文件路径, GetType(T))
            Catch
                Return Nothing
            End Try
        End Function
        Public Function 从Byte数组反序列化_XML格式(Of T As Class)(Obj As T, Bts As Byte()) As T
            Try
                Return (New 反射.XML序列化).反序列化(Bts, GetType(T))
            Catch
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' The string is always encoded as UTF-8 here; use the overload that takes 编码 to choose
        ''' another encoding.
        ''' </summary>
        Public Function 从XML字符串反序列化_XML序列化格式(Of T As Class)(XML As String) As T
            Try
                Return (New 反射.XML序列化).反序列化(Encoding.UTF8.GetBytes(XML), GetType(T))
            Catch
                Return Nothing
            End Try
        End Function
        ''' <param name="文件路径">不能为文件夹,必须制定具体文件名</param>
        Public Function 从文件路径反序列化_XML格式(Of T As Class)(文件路径 As String) As T
            Try
                Return (New 反射.XML序列化).反序列化(文件路径, GetType(T))
            Catch
                Return Nothing
            End Try
        End Function
        Public Function 从Byte数组反序列化_XML格式(Of T As Class)(Bts As Byte()) As T
            Try
                Return (New 反射.XML序列化).反序列化(Bts, GetType(T))
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The encoding is passed through to the XML serializer, so it controls how the XML text is
        ''' produced.
        ''' </summary>
        Public Function 序列化成XML字符串_XML格式(Of T As Class)(Obj As T, 编码 As Encoding) As String
            Try
                Return (New 反射.XML序列化).序列化(Obj, 编码)
            Catch ex As Exception
                Call MsgBox(ex.Message, , "错误")
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Same behaviour as the overload without Obj; Obj only lets the compiler infer T.
        ''' </summary>
        Public Function 从XML字符串反序列化_XML序列化格式(Of T As Class)(Obj As T, XML As String) As T
            Try
                Return (New 反射.XML序列化).反序列化(Encoding.UTF8.GetBytes(XML), GetType(T))
            Catch
                Return Nothing
            End Try
        End Function
        ''' <param name="文件路径">不能为文件夹,必须制定具体文件名</param>
        ''' <param name="编码">写入文件时的编号.一般可不指定此参数, 也可以指定Encoding.Default 以默认系统编码读取也可以使用GBK, ascii等编码进行读取</param>
        Public Function 从文件路径反序列化_XML格式(Of T As Class)(Obj As T, 文件路径 As String, 编码 As Encoding) As T
            Try
                ' The encoding is handed to the XML reader for the file, so it must match the
                ' encoding the file was written with.
                Return (New 反射.XML序列化).反序列化(文件路径, GetType(T), 编码)
            Catch
                Return Nothing
            End Try
        End Function
#End Region


    End Module

End Namespace

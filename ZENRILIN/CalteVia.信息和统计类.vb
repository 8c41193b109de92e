' Holds the small data types the CalteVia service uses to describe responses, packed payloads,
' call statistics and server information. 获取返回内容 turns a raw byte body plus an HTTP response into
' a 返回内容 whose kind comes from the 类型 header. 包数据 keeps a byte payload and hands it to the shared
' CalteVia.解包 overloads when asked. The statistics classes and CalteVia信息 keep their state in
' Friend fields that other code in the assembly fills, and expose it through read-only properties,
' while the three attribute classes carry no data and only mark members.
Option Strict Off
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Collections.Concurrent
Imports System.Management
Imports System.Data.Common
Imports System.Net
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Public Class CalteVia

    ''' <summary>
    ''' 需要向客户端返回的内容
    ''' </summary>
    Partial Public Class 返回内容

        ''' <summary>
        ''' 处理返回内容,拆包
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function 获取返回内容(Bts As Byte(), Response As HttpWebResponse) As 返回内容
            ' Any exception is swallowed and reported as Nothing, the same result as a missing
            ' type header, so callers must handle Nothing.
            Try
                Dim fhnr As New 返回内容
                fhnr.数据 = Bts
                ' With no response object the result keeps only the bytes and no header-derived
                ' type is assigned.
                If Response IsNot Nothing Then
                    Dim 类型 As String = Response.Headers.Get("类型")
                    ' A missing or whitespace-only 类型 header discards the whole result, even
                    ' though the bytes were already stored.
                    If 类型 Is Nothing OrElse 类型.Trim.Length = 0 Then
                        Return Nothing
                    End If
                    Dim b64_返回内容 As String = Response.Headers.Get("返回内容")
                    ' Header text is matched exactly against enum member names, so a header of 视频
                    ' selects 视频 but the numeric text 5 matches nothing; 文本 has no branch, and any
                    ' unmatched value leaves 返回类型 as it was.
                    If 类型 = 返回内容.类型.原始字节数组.ToString Then
                        fhnr.返回类型 = 返回内容.类型.原始字节数组
                    ElseIf 类型 = 返回内容.类型.音频.ToString Then
                        fhnr.返回类型 = 返回内容.类型.音频
                    ElseIf 类型 = 返回内容.类型.视频.ToString Then
                        fhnr.返回类型 = 返回内容.类型.视频
                    ElseIf 类型 = 返回内容.类型.图像.ToString Then
                        fhnr.返回类型 = 返回内容.类型.图像
                    ElseIf 类型 = 返回内容.类型.打包数据.ToString Then
                        fhnr.返回类型 = 返回内容.类型.打包数据
                    ElseIf 类型 = 返回内容.类型.文件.ToString Then
                        fhnr.返回类型 = 返回内容.类型.文件
                    ElseIf 类型 = 返回内容.类型.Base64文本.ToString Then
                        fhnr.返回类型 = 返回内容.类型.Base64文本
                    End If
                End If
                Return fhnr
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The numbers are fixed explicitly; the chain above compares member names, not these
        ''' values.
        ''' </summary>
        Public Enum 类型
            文本 = 0
            文件 = 1
            Base64文本 = 2
            原始字节数组 = 3
            音频 = 4
            视频 = 5
            图像 = 6
            打包数据 = 7
        End Enum
    End Class

    ''' <summary>
    ''' Wraps a byte payload so it can be passed around whole and unpacked later, either untyped or
    ''' as T.
    ''' </summary>
    Public NotInheritable Class 包数据
        Private _payload As Byte()

        Public Sub New(B As Byte())
            _payload = B
        End Sub

        ''' <summary>
        ''' Returns the same array given to the constructor, so changes made through it affect later
        ''' unpacking.
        ''' </summary>
        Public ReadOnly Property Data As Byte()
            Get
                Return _payload
            End Get
        End Property

        ''' <summary>
        ''' Both unpack methods delegate to the shared CalteVia.解包 overloads with the stored bytes;
        ''' nothing is cached, so each call unpacks again.
        ''' </summary>
        Public Function 解包() As Object
            Return CalteVia.解包(_payload)
        End Function

        Public Function 解包(Of T)() As T
            Return CalteVia.解包(Of T)(_payload)
        End Function
    End Class

    <AttributeUsage(AttributeTargets.Method Or AttributeTargets.Property, AllowMultiple:=False)>
    Public NotInheritable Class 免身份验证
        Inherits Attribute
    End Class

    <AttributeUsage(AttributeTargets.Method Or AttributeTargets.Property, AllowMultiple:=False)>
    Public NotInheritable Class 身份验证
        Inherits Attribute
    End Class

    <DebuggerDisplay("找到默认执行方法")>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=False)>
    Public Class 默认执行
        Inherits Attribute
    End Class

    Friend Class IP请求时间
        Public ClientAddress As Object = ""
        ''' <summary>
        ''' Stamped with local time when the instance is created.
        ''' </summary>
        Public RequestTime As DateTime = Now
    End Class

    <Serializable>
    Friend Class 统计KeyValue
        Public ClassName As String = ""
        Public Key As String = ""
        Public Value As Long
        Public IPLst As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(_ClassName As String, _Key As String, _Value As Long, _IPLst As List(Of String))
            ClassName = _ClassName
            Key = _Key
            Value = _Value
            ' The caller's list is stored by reference, and Nothing is accepted here.
            IPLst = _IPLst
        End Sub

        Public Overrides Function ToString() As String
            ' Guards against a Nothing list from the constructor or deserialization so the Count
            ' read below cannot throw.
            If IPLst Is Nothing Then
                IPLst = New List(Of String)
            End If
            Return String.Format("", ClassName, Key, Value, IPLst.Count)
        End Function
    End Class

    <Serializable>
    Public NotInheritable Class 调用统计信息
        Friend _类名 As String
        Friend _方法名 As String = ""
        Friend _调用次数 As Long
        Friend _客户端IP地址列表 As New List(Of String)

        Public ReadOnly Property 类名 As String
            Get
                Return _类名
            End Get
        End Property

        Public ReadOnly Property 方法名 As String
            Get
                Return _方法名
            End Get
        End Property

        Public ReadOnly Property 调用次数 As Long
            Get
                Return _调用次数
            End Get
        End Property

        ''' <summary>
        ''' Hands out the live internal list, so callers can add or remove addresses in place.
        ''' </summary>
        Public ReadOnly Property 客户端IP地址列表 As List(Of String)
            Get
                Return _客户端IP地址列表
            End Get
        End Property

        Public Overrides Function ToString() As String
            If _客户端IP地址列表 Is Nothing Then
                _客户端IP地址列表 = New List(Of String)
            End If
            Return String.Format("", _类名, _方法名, _调用次数, _客户端IP地址列表.Count)
        End Function
    End Class

    ''' <summary>
    ''' API类信息
    ''' </summary>
    <Serializable>
    Partial Public Class CalteVia信息
        ''' <summary>
        ''' ScriptIgnore keeps JavaScriptSerializer from emitting these backing fields, so JSON
        ''' output carries the read-only properties instead.
        ''' </summary>
        <ScriptIgnore>
        Friend _服务端名称 As String
        <ScriptIgnore>
        Friend _内网IP地址 As String
        <ScriptIgnore>
        Friend _服务端版本 As String
        <ScriptIgnore>
        Friend _外网IP地址 As String
        <ScriptIgnore>
        Friend _端口 As Integer
        <ScriptIgnore>
        Friend _API类 As List(Of API类信息)
        <ScriptIgnore>
        Friend _启用文件服务 As String
        <ScriptIgnore>
        Friend _文件服务路径 As String
        <ScriptIgnore>
        Friend _允许跨域访问 As String

        ''' <summary>
        ''' Starts with an empty class list so the count and sum properties work before any class is
        ''' added.
        ''' </summary>
        Public Sub New()
            _API类 = New List(Of API类信息)
        End Sub

        Public ReadOnly Property 允许跨域访问 As String
            Get
                Return _允许跨域访问
            End Get
        End Property

        Public ReadOnly Property 启用文件服务 As String
            Get
                Return _启用文件服务
            End Get
        End Property

        Public ReadOnly Property 文件服务路径 As String
            Get
                Return _文件服务路径
            End Get
        End Property

        Public ReadOnly Property 服务端名称 As String
            Get
                Return _服务端名称
            End Get
        End Property

        Public ReadOnly Property 服务端版本 As String
            Get
                Return _服务端版本
            End Get
        End Property

        Public ReadOnly Property 内网IP地址 As String
            Get
                Return _内网IP地址
            End Get
        End Property

        Public ReadOnly Property 外网IP地址 As String
            Get
                Return _外网IP地址
            End Get
        End Property

        Public ReadOnly Property 端口 As Integer
            Get
                Return _端口
            End Get
        End Property

        Public ReadOnly Property API数量 As Integer
            Get
                ' Totals each class's API数量 through 神扩展.求和; with two classes of 3 and 5 APIs the
                ' result is 8.
                Return CInt(ZENRILIN.神扩展.神扩展.求和(_API类, Function(S As API类信息) S.API数量))
            End Get
        End Property

        Public ReadOnly Property 类数量 As Integer
            Get
                Return _API类.Count
            End Get
        End Property

        Public ReadOnly Property API类 As API类信息()
            Get
                ' ToArray builds a new array, so callers cannot change the list's membership,
                ' though the elements themselves are shared.
                Return _API类.ToArray
            End Get
        End Property

    End Class

End Class

End Namespace

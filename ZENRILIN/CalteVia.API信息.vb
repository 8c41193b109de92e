' Holds the descriptive records for web API classes, their methods and their parameters, plus
' helpers that set HTTP status codes and a small named-object container. In each record class,
' Friend underscore fields carry the data and are filled by code in the same assembly. The public
' read-only properties are what outside callers and serializers see. A class record (API类信息) owns
' a list of method records (API信息), and each method record owns a list of parameter records (参数).
' 客户端状态码 writes a status code onto a client's HTTP response and passes the message text through.
' 自动属性API wraps a two-value entry collection behind paired English and Chinese method names.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Public Class CalteVia

    <Serializable()>
    Public Class API类信息
        ''' <summary>
        ''' Each underscore field carries ScriptIgnore, so JavaScriptSerializer output is driven by
        ''' the public read-only properties of the same names instead.
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _类名称 As String
        ''' <summary>
        ''' The [WebAPI] class itself; LoadApiMethods finds this entry by it.
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend 类 As Type
        ''' <summary>
        ''' 类名称
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 类名称 As String
            Get
                Return _类名称
            End Get
        End Property
        <Web.Script.Serialization.ScriptIgnore()> Friend _别名 As String
        ''' <summary>
        ''' 类的别名
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 别名 As String
            Get
                Return _别名
            End Get
        End Property
        ''' <summary>
        ''' Has no initializer, so it must be assigned before API列表 or API数量 is read, or those
        ''' getters throw NullReferenceException.
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _API列表 As List(Of API信息)
        ''' <summary>
        ''' 这个类的全部API
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property API列表 As API信息()
            Get
                ' ToArray hands out a fresh array, so callers cannot add to or remove from the
                ' stored list through this property.
                Return _API列表.ToArray()
            End Get
        End Property

        ''' <summary>
        ''' 这个类的API数量
        ''' </summary>
        Public ReadOnly Property API数量 As Integer
            Get
                ' Reads the count straight from the list without building the array that API列表
                ' would.
                Return _API列表.Count
            End Get
        End Property


    End Class


    ''' <summary>
    ''' WebAPI的信息
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class API信息

        ''' <summary>
        ''' Only _参数 gets a value at construction; every other field starts as Nothing until the
        ''' owning code fills it.
        ''' </summary>
        Sub New()

        End Sub

        <Web.Script.Serialization.ScriptIgnore()> Friend _名称 As String

        ''' <summary>
        ''' Backed by _返回值类型, which is declared at the end of this class.
        ''' </summary>
        Public ReadOnly Property 返回值类型 As String
            Get
                Return _返回值类型
            End Get
        End Property

        <Web.Script.Serialization.ScriptIgnore()> Friend _身份验证 As String

        Public ReadOnly Property 身份验证 As String
            Get
                Return _身份验证
            End Get
        End Property

        ''' <summary>
        ''' WebAPI名称，必须唯一
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 名称 As String
            Get
                Return _名称
            End Get
        End Property

        <Web.Script.Serialization.ScriptIgnore()> Friend _别名 As String
        ''' <summary>
        ''' WebAPI的别名
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 别名 As String
            Get
                Return _别名
            End Get
        End Property

        ''' <summary>
        ''' Kept as text and converted on every read by the 隐藏 property below.
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _隐藏 As String
        ''' <summary>
        ''' 如果隐藏则该WebAPI不会出现在API目录列表中
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 隐藏 As Boolean
            Get
                ' CBool accepts "True"/"False" in any case, and numbers by value, so "0" gives
                ' False and "1" gives True. Any other text makes this getter throw
                ' InvalidCastException.
                Return CBool(_隐藏)
            End Get
        End Property

        ''' <summary>
        ''' Declared as String although Count is an Integer, so the count is converted implicitly: a
        ''' method with two parameters reports "2".
        ''' </summary>
        Public ReadOnly Property 参数数量 As String
            Get
                Return _参数.Count
            End Get
        End Property

        <Web.Script.Serialization.ScriptIgnore()> Friend _说明 As String
        ''' <summary>
        ''' API的说明
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 说明 As String
            Get
                Return _说明
            End Get
        End Property

        ''' <summary>
        ''' A Long, so the counter does not wrap at the Integer limit of 2,147,483,647.
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _请求次数 As Long
        ''' <summary>
        ''' 请求次数
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 请求次数 As Long
            Get
                Return _请求次数
            End Get
        End Property

        <Web.Script.Serialization.ScriptIgnore()> Friend _令牌 As String
        ''' <summary>
        ''' 这个API的令牌列表，多个令牌用-分隔
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 令牌 As String
            Get
                Return _令牌
            End Get
        End Property

        ''' <summary>
        ''' Created with New, so 参数 and 参数数量 work on a fresh record: with no parameters they give an
        ''' empty array and "0".
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _参数 As New List(Of 参数)
        ''' <summary>
        ''' 参数列表
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 参数 As 参数()
            Get
                ' Returns a copy, as with API列表, so the stored parameter list cannot be changed
                ' through this property.
                Return _参数.ToArray()
            End Get
        End Property

        ''' <summary>
        ''' Kept as text, so any numeric reading of the limit has to parse it first.
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _请求频率限制 As String
        ''' <summary>
        ''' 请求频率限制，每单位时间最多请求次数，为0表示不限制
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property 请求频率限制 As String
            Get
                Return _请求频率限制
            End Get
        End Property

        ''' <summary>
        ''' Backing field for 返回值类型 near the top of the class.
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _返回值类型 As String
    End Class

    ''' <summary>
    ''' 参数类型，此处的参数名称是小写
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class 参数

        ''' <summary>
        ''' #如果这个参数的说明不为空，前面带上#，说明这个参数为对象
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _参数名称 As String

        ''' <summary>
        ''' 可选/带默认值（-分隔）
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _可选 As String

        ''' <summary>
        ''' 请注意，这里是自定义的数据类型！
        ''' string byte short ushort int uint long ulong 
        ''' IP地址 邮箱地址 手机号码
        ''' 支持枚举类型，枚举名以“枚：”三个字开头，枚举值使用#分隔，例如：
        ''' ---------------------------------------------------------
        ''' <b>枚：创建文件时</b><br/>
        ''' <i>常用的文件操作</i><br/>
        ''' " &lt;锐-UseOuterPath-使用外部路径&gt;/false<br/>
        ''' " &lt;调整-StillReadIfExists-如果目标文件存在，并采用先读取，然后修改/false<br/>
        ''' " &lt;编码.后备列表-BackupEncodings&gt;/枚：编码列表-Default-WAPI默认#Ascii#Unicode(小尾)#Unicode(大尾)#Utf-7#Utf-8#GB2312#GB18030#GBK/null<br/>
        ''' " &lt;锐-Encoding-编码&gt;/<br/>
        ''' ---------------------------------------------------------
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _参数类型 As String

        ''' <summary>
        ''' Exposed unchanged through the 默认值 property below.
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _默认值 As String

        ''' <summary>
        ''' #后面跟的是参数类型
        ''' </summary>
        <Web.Script.Serialization.ScriptIgnore()> Friend _参数说明 As String

        Public ReadOnly Property 参数说明 As String
            Get
                Return _参数说明
            End Get
        End Property

        Public ReadOnly Property 参数名称 As String
            Get
                Return _参数名称
            End Get
        End Property

        Public ReadOnly Property 参数类型 As String
            Get
                Return _参数类型
            End Get
        End Property

        Public ReadOnly Property 可选 As String
            Get
                Return _可选
            End Get
        End Property

        Public ReadOnly Property 默认值 As String
            Get
                Return _默认值
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Every property here writes its status code onto the client's response and returns the
    ''' message unchanged, or Nothing when none is given. Reading one is therefore a side effect,
    ''' and if several are read for one response the last one read sets the code.
    ''' </summary>
    Public Class 客户端状态码
        ''' <summary>
        ''' 403
        ''' </summary>
        ''' <param name="客户端">WebAPI客户端</param>
        ''' <param name="返回信息">返回信息</param>
        ''' <returns></returns>
        Public Shared ReadOnly Property 拒绝访问(客户端 As WebAPI客户端, Optional 返回信息 As String = Nothing) As String
            Get
                客户端._context.Response.StatusCode = 403
                ' The message is not written to the response here. It only reaches the client if
                ' the caller returns or writes it.
                Return 返回信息
            End Get
        End Property

        ''' <summary>
        ''' 400
        ''' </summary>
        ''' <param name="客户端">WebAPI客户端</param>
        ''' <param name="返回信息">返回信息</param>
        ''' <returns></returns>
        Public Shared ReadOnly Property 错误的请求(客户端 As WebAPI客户端, Optional 返回信息 As String = Nothing) As String
            Get
                客户端._context.Response.StatusCode = 400
                Return 返回信息
            End Get
        End Property

        ''' <summary>
        ''' 404
        ''' </summary>
        ''' <param name="客户端">WebAPI客户端</param>
        ''' <param name="返回信息">返回信息</param>
        ''' <returns></returns>
        Public Shared ReadOnly Property 找不到页面(客户端 As WebAPI客户端, Optional 返回信息 As String = Nothing) As String
            Get
                客户端._context.Response.StatusCode = 404
                Return 返回信息
            End Get
        End Property

        ''' <summary>
        ''' 415
        ''' </summary>
        ''' <param name="客户端">WebAPI客户端</param>
        ''' <param name="返回信息">返回信息</param>
        ''' <returns></returns>
        Public Shared ReadOnly Property 不支持的媒体类型(客户端 As WebAPI客户端, Optional 返回信息 As String = Nothing) As String
            Get
                客户端._context.Response.StatusCode = 415
                Return 返回信息
            End Get
        End Property

        ''' <summary>
        ''' 417
        ''' </summary>
        ''' <param name="客户端">WebAPI客户端</param>
        ''' <param name="返回信息">返回信息</param>
        ''' <returns></returns>
        Public Shared ReadOnly Property 执行失败(客户端 As WebAPI客户端, Optional 返回信息 As String = Nothing) As String
            Get
                客户端._context.Response.StatusCode = 417
                Return 返回信息
            End Get
        End Property

        ''' <summary>
        ''' 401
        ''' </summary>
        ''' <param name="客户端">WebAPI客户端</param>
        ''' <param name="返回信息">返回信息</param>
        ''' <returns></returns>
        Public Shared ReadOnly Property 用户名或密码无效(客户端 As WebAPI客户端, Optional 返回信息 As String = Nothing) As String
            Get
                客户端._context.Response.StatusCode = 401
                Return 返回信息
            End Get
        End Property

        ''' <summary>
        ''' 500
        ''' </summary>
        ''' <param name="客户端">WebAPI客户端</param>
        ''' <param name="返回信息">返回信息</param>
        ''' <returns></returns>
        Public Shared ReadOnly Property 服务器内部错误(客户端 As WebAPI客户端, Optional 返回信息 As String = Nothing) As String
            Get
                客户端._context.Response.StatusCode = 500
                Return 返回信息
            End Get
        End Property

        ''' <summary>
        ''' 200
        ''' </summary>
        ''' <param name="客户端">WebAPI客户端</param>
        ''' <param name="返回信息">返回信息</param>
        ''' <returns></returns>
        Public Shared ReadOnly Property 确定(客户端 As WebAPI客户端, Optional 返回信息 As String = Nothing) As String
            Get
                客户端._context.Response.StatusCode = 200
                ' Setting 200 explicitly overrides any error code that an earlier read of another
                ' property in this class set on the same response.
                Return 返回信息
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Each English-named member has a Chinese twin that makes the same call, so the two names can
    ''' be used interchangeably.
    ''' </summary>
    Public Class 自动属性API
        Friend _items As New ZENRILIN.神扩展.DORVAZO.DualValueEntryCollection(Of String, Object)
        Public Sub Add(对象名称 As String, 对象 As Object)
            _items.添加(对象名称, 对象)
        End Sub
        ''' <summary>
        ''' Stores the object under an empty string as its name, so several unnamed objects share
        ''' the same name "".
        ''' </summary>
        Public Sub Add(对象 As Object)
            _items.添加("", 对象)
        End Sub
        Public Sub 添加(对象名称 As String, 对象 As Object)
            _items.添加(对象名称, 对象)
        End Sub
        Public Sub 添加(对象 As Object)
            _items.添加("", 对象)
        End Sub
        Public Sub Clear()
            _items.清空()
        End Sub
        Public Sub 清空()
            _items.清空()
        End Sub
        Public Sub RemoveAt(序号 As Integer)
            ' Removes by position in the collection; the range check and behaviour for a bad index
            ' belong to 移除指定序号的项.
            _items.移除指定序号的项(序号)
        End Sub
        Public Sub 移除(序号 As Integer)
            _items.移除指定序号的项(序号)
        End Sub
        Public Sub RemoveFrom(对象名称 As String)
            ' Passes a predicate to 删除 that selects entries whose 值 equals the given name, so
            ' every matching entry is targeted, not just the first.
            _items.删除(Function(x As ZENRILIN.神扩展.DORVAZO.键值II(Of String, Object)) x.值 = 对象名称)
        End Sub

        Public Sub 移除对象名称的项(对象名称 As String)
            _items.删除(Function(x As ZENRILIN.神扩展.DORVAZO.键值II(Of String, Object)) x.值 = 对象名称)
        End Sub

        ''' <summary>
        ''' Returns the stored collection itself, not a copy, so changes made through the returned
        ''' object show up in this instance.
        ''' </summary>
        Public Function Items() As ZENRILIN.神扩展.DORVAZO.DualValueEntryCollection(Of String, Object)
            Return _items
        End Function
    End Class

End Class
End Namespace

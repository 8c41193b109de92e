' Defines the metadata used to expose code as web API endpoints through reflection. It has
' attributes for classes, methods, properties, parameters and return content, plus an internal
' record for each exposed method that pairs a target type with a MethodInfo. The WebAPI class
' attribute keeps a list of these records and works out its URL from either an explicit node path
' or its route path. Each record renders itself either as a readable description or as a
' newline-joined signature built from its header block, its route-or-method text and its parameter
' block.
Imports System.Reflection

Namespace ZENRILIN
Partial Public Class CalteVia
    Partial Friend Class APIMehods
        ''' <summary>
        ''' The default is the upper-case text of a new GUID with every "1706" substring removed, so
        ''' each record starts with its own GUID-based value until one is assigned.
        ''' </summary>
        Friend MethodName As Object = Guid.NewGuid().ToString().ToUpper().Replace("1706", "")
        Friend 方法 As Object
        Friend RouteName As Object = ""
        Friend AllowAnonymous As Boolean = False
        Friend Description As Object = ""
        Friend DefaultValue As Object = ""
        Friend LastCallTicks As Long = 0
        Friend IsEnabled As Boolean = False
        Friend SortOrder As Integer = -1
        Friend Priority As Integer = -1
        Friend IsDistributed As Boolean = False
        Friend IsAsync As Boolean = False
        Friend CallIntervalLimit As UInteger = 0
        Friend IsPublic As Boolean = False
        Friend Summary As Object = ""
        Friend RequestTimes As New List(Of IP请求时间)
        Friend Path As Object = ""
        ''' <summary>
        ''' Even a record that never receives an explicit return-content attribute holds one,
        ''' defaulting to the raw byte array kind.
        ''' </summary>
        Friend ContentType As Object = New 返回内容类型(返回内容.类型.原始字节数组)
        Friend ParameterNames As New List(Of String)
        Friend HasParameters As Boolean = False
        Friend IsLocked As Boolean = False
        Friend IsDebug As Boolean = False
        Friend IsReadOnly As Boolean = False

        Public Sub New()

        End Sub
        ''' <summary>
        ''' When RouteName is empty, ToString and BuildSignature dereference 方法, so it must be set
        ''' before either is called; the parameterless constructor leaves it Nothing.
        ''' </summary>
        Public Sub New(ByVal 类型 As Object, 方法信息 As MethodInfo)
            Me.TargetType = 类型
            Me.方法 = 方法信息
        End Sub
        Public Overrides Function ToString() As String
            Dim 描述 As New List(Of String)
            ' A non-empty RouteName takes precedence, so RouteName "user/list" yields "user/list";
            ' a RouteName that is Nothing or empty falls back to the MethodInfo text.
            If Me.RouteName IsNot Nothing AndAlso CStr(Me.RouteName) <> "" Then
                描述.Add(CStr(Me.RouteName))
            Else
                描述.Add(Me.方法.ToString)
            End If
            ' Produces a fixed eight-line block joined with the platform newline. The 参数列表 line
            ' carries the route-or-method text chosen above.
            Return String.Join(System.Environment.NewLine, New List(Of String) From {
                               "WebAPI方法",
                               "",
                               $"类型:{Me.TargetType.ToString}",
                               $"方法:{Me.方法.ToString}",
                               $"参数列表:{String.Join(System.Environment.NewLine, 描述.ToArray)}",
                               "",
                               $"通讯令牌:{Me.HeaderBlock}",
                               $"安全通讯令牌:{Me.ParameterBlock}"
                               }.ToArray)
        End Function
        ''' <summary>
        ''' The three parts are joined in a fixed order: header block, route-or-method text,
        ''' parameter block. Reordering them changes every signature string produced.
        ''' </summary>
        Friend Function BuildSignature() As String
            Dim 描述 As New List(Of String)
            If Me.RouteName IsNot Nothing AndAlso CStr(Me.RouteName) <> "" Then
                描述.Add(CStr(Me.RouteName))
            Else
                描述.Add(Me.方法.ToString)
            End If
            Return String.Join(System.Environment.NewLine, New List(Of String) From {
                               Me.HeaderBlock,
                               String.Join(System.Environment.NewLine, 描述.ToArray),
                               Me.ParameterBlock
                               }.ToArray)
        End Function
    End Class
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=False)>
    Public Class CalteVia方法
        Inherits System.Attribute
        Public 隐藏 As Boolean
        Public 说明 As String
        Public 单IP调用限制间隔 As UInteger
        Public 默认API As Boolean
    End Class
    ''' <summary>
    ''' 标记在类上，标识整个类都暴露WebAPI
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class, AllowMultiple:=False)>
    Partial Public Class WebAPI
        Inherits System.Attribute
        Friend _routePath As String = ""
        ''' <summary>
        ''' Only the reference is ReadOnly. Method records can still be added to or removed from the
        ''' list, but the list itself cannot be replaced.
        ''' </summary>
        Friend ReadOnly _methods As New List(Of APIMehods)
        Friend _owner As CalteVia = Nothing
        Friend _isLoaded As Boolean = False
        Friend _identifier As String = Nothing
        Public 作为分布式节点 As Boolean = False
        Public 从文本文件获取节点路径 As String = ""
        Public 节点路径 As String = ""
        Public 说明 As String = ""
        Public 隐藏 As Boolean = False
        Friend _isRunning As Boolean = False
        Friend _isInitialized As Boolean = False
        Public Sub New(ByVal 标识符 As String)
            Me._identifier = 标识符
        End Sub
        ''' <summary>
        ''' A non-empty 节点路径 is returned unchanged, without trimming. Otherwise the route path is
        ''' returned with its leading and trailing slashes stripped, so "/api/user/" becomes
        ''' "api/user".
        ''' </summary>
        Friend Function Url() As String
            If Me.节点路径 Is Nothing Then
                Return Me._routePath.Trim("/"c)
            Else
                If Me.节点路径 = "" Then
                    Return Me._routePath.Trim("/"c)
                Else
                    Return Me.节点路径
                End If
            End If
        End Function
        ''' <summary>
        ''' Joins each method record's description with vbNewLine; an empty method list yields an
        ''' empty string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim 所有方法 As New List(Of String)
            Dim max = Me._methods.Count - 1
            Dim i = 0
            Do While i <= max
                所有方法.Add(Me._methods(i).ToString)
                i += 1
            Loop

            Return Join(所有方法.ToArray, vbNewLine)
        End Function
    End Class
    ''' <summary>
    ''' 此标记在类中声明的属性，标识该属性可以远程调用
    ''' 属性参数：[隐藏] 默认为False
    ''' [说明]
    ''' [单IP调用限制间隔]
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False)>
    Public Class 自动WebAPI
        Inherits System.Attribute
        ''' <summary>
        ''' Friend fields cannot be set as named arguments where the attribute is applied, so only
        ''' the public fields below are configurable from attribute syntax.
        ''' </summary>
        Friend TargetProperty As PropertyInfo
        Friend HostObject As Object
        Friend Category As String = ""
        Public 宿主对象名称 As String = ""
        Public 隐藏 As Boolean = False
        Public 说明 As String = ""
        Public 单IP调用限制间隔 As UInteger = 0
        Friend IsRequired As Boolean = False
        Friend IsCached As Boolean = False
        Friend IsSerialized As Boolean = False
        Friend IsNullable As Boolean = False
        Friend IsIndexed As Boolean = False
        Friend MinLength As Integer = 0
        Friend MaxLength As Integer = 0
        Friend IsValidated As Boolean = False
    End Class
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=False)>
    Public Class 返回内容类型
        Inherits System.Attribute
        ''' <summary>
        ''' Starts as the raw byte array kind and is overwritten by the constructor argument.
        ''' </summary>
        Friend ContentKind As 返回内容.类型 = 返回内容.类型.原始字节数组
        ''' <summary>
        ''' 标注WebAPI方法返回内容的类型
        ''' </summary>
        Public Sub New(ByVal 类型 As 返回内容.类型)
            Me.ContentKind = 类型
        End Sub
    End Class

    ''' <summary>
    ''' 属性参数：说明:参数功能说明
    ''' </summary>
    <AttributeUsage(AttributeTargets.Parameter, AllowMultiple:=False)>
    Public Class API参数
        Inherits System.Attribute
        Public 说明 As String = ""
        Friend ParamName As String = ""
        Public Sub New()

        End Sub
        ''' <summary>
        ''' A Nothing argument is stored as "", so 说明 never holds Nothing after this constructor
        ''' runs.
        ''' </summary>
        Public Sub New(ByVal _说明 As String)
            If _说明 Is Nothing Then
                Me.说明 = ""
            Else
                Me.说明 = _说明
            End If
        End Sub
    End Class
End Class
End Namespace

' Holds the configuration object for the CalteVia web service, together with its designer support.
' RegisterErrorDescriptions fills _errorDescriptions from the Description attributes on the fields
' of 错误代码. ConfigDesigner lets a property grid expand a settings object while showing a fixed
' caption. 配置ws keeps each setting in a backing field set up by its constructor. Most properties
' simply pass values through, but the redirect and single-IP-limit setters call back into the
' owning CalteVia, so Server must be set before those setters run.
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Management
Imports System.Text
Imports System.Drawing.Design

Namespace ZENRILIN
Partial Public Class CalteVia

    ''' <summary>
    ''' Uses reflection to read every public field of 错误代码 and records the first
    ''' DescriptionAttribute of each field under that field's name. Fields without the attribute are
    ''' skipped.
    ''' </summary>
    Friend Sub RegisterErrorDescriptions()
        Dim fields As Reflection.FieldInfo() = GetType(错误代码).GetFields()
        For Each field As Reflection.FieldInfo In fields
            Dim attributes As DescriptionAttribute() = field.GetCustomAttributes(GetType(DescriptionAttribute), True)
            If attributes IsNot Nothing AndAlso attributes.Length <> 0 Then
                ' The ContainsKey check makes repeated calls harmless: an existing entry is kept
                ' and never overwritten, so a second call adds nothing.
                If Not _errorDescriptions.ContainsKey(field.Name) Then
                    _errorDescriptions.Add(field.Name, attributes(0).Description.Replace("", ""))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converter for settings objects that the property grid shows as expandable nodes.
    ''' </summary>
    Public Class ConfigDesigner
        Inherits ExpandableObjectConverter
        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            ' Only conversion to String is replaced. Every other target type goes to the base
            ' expandable behaviour, which supplies the child properties.
            If destinationType IsNot GetType(String) Then
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            Else
                Return "展开设置项..."
            End If
        End Function
    End Class

    Partial Public NotInheritable Class 配置ws
        ''' <summary>
        ''' SerialPort and UseCrc16Flag are Friend fields that back the 串口通讯 and 串口使用CRC16校验
        ''' properties, so other code in the assembly can read or write them without going through
        ''' the setters.
        ''' </summary>
        Friend SerialPort As 串口通讯
        Friend UseCrc16Flag As Boolean
        ''' <summary>
        ''' Owning server. The redirect and single-IP setters call into it, so it must not be
        ''' Nothing when those setters run.
        ''' </summary>
        Friend Server As CalteVia
        Private _allowCrossOrigin As Boolean
        Private _redirectReadTimeout As Integer
        Private _useHttpsPrefix As Boolean
        Private _logApiNames As Boolean
        Private _optionFlag As Boolean
        Private _limitSingleIp As Boolean
        Private _enableCallStats As Boolean
        Private _enableRedirect As Boolean
        Private _serialResponsePrefix As Byte()
        Private _enableLargeData As Boolean
        Private _enableFileService As Boolean
        Private _fileServiceFolder As String
        Private _redirectHost As String
        Private _redirectPort As Integer
        Private _siteName As String
        Private Shared _defaultSiteName As String = ""

        ''' <summary>
        ''' Sets every backing field to its default and stores the owning server. For example, a new
        ''' instance allows cross-origin access, has a redirect read timeout of 10000 and the site
        ''' name "OtherAPI", and has redirect, file service, large data and call statistics all off.
        ''' </summary>
        Public Sub New(ByVal W As CalteVia)
            SerialPort = 神扩展.空值
            UseCrc16Flag = False
            _allowCrossOrigin = True
            _redirectReadTimeout = 10000
            _useHttpsPrefix = False
            _logApiNames = False
            _optionFlag = False
            _limitSingleIp = False
            _enableCallStats = False
            _enableRedirect = False
            _serialResponsePrefix = 神扩展.空值
            _enableLargeData = False
            _enableFileService = False
            _fileServiceFolder = ""
            _siteName = "OtherAPI"
            _enableIpWhitelist = True
            _enableAuthentication = False
            Server = W
        End Sub

        '允许跨域访问
        Public Property 允许跨域访问 As Boolean
            Get
                Return _allowCrossOrigin
            End Get
            Set(value As Boolean)
                _allowCrossOrigin = value
            End Set
        End Property

        Public Property 重定向读取超时时间 As Integer
            Get
                Return _redirectReadTimeout
            End Get
            Set(value As Integer)
                ' No range check is applied, so any Integer, including zero or a negative value,
                ' is stored as given.
                _redirectReadTimeout = value
            End Set
        End Property

        '使用HTTPS前缀
        Public Property 使用HTTPS前缀 As Boolean
            Get
                Return _useHttpsPrefix
            End Get
            Set(value As Boolean)
                _useHttpsPrefix = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue(False) matches the value the constructor sets, so a property grid treats
        ''' the setting as changed only after it differs from False.
        ''' </summary>
        <DefaultValue(False)>
        Public Property 输出请求API名称 As Boolean
            Get
                Return _logApiNames
            End Get
            Set(value As Boolean)
                _logApiNames = value
            End Set
        End Property

        '启用调用统计
        Public Property 启用调用统计 As Boolean
            Get
                Return _enableCallStats
            End Get
            Set(value As Boolean)
                _enableCallStats = value
            End Set
        End Property

        '字节数组用于串口返回时添加前缀
        Public Property 串口返回时添加前缀 As Byte()
            Get
                ' Returns the stored array itself rather than a copy, so a caller that modifies
                ' the returned array also changes the stored prefix.
                Return _serialResponsePrefix
            End Get
            Set(value As Byte())
                _serialResponsePrefix = value
            End Set
        End Property

        '串口使用CRC16校验
        Public Property 串口使用CRC16校验 As Boolean
            Get
                Return UseCrc16Flag
            End Get
            Set(value As Boolean)
                UseCrc16Flag = value
            End Set
        End Property

        Public Property 启用大数据量支持 As Boolean
            Get
                Return _enableLargeData
            End Get
            Set(value As Boolean)
                _enableLargeData = value
            End Set
        End Property

        Public Property 启用文件服务 As Boolean
            Get
                Return _enableFileService
            End Get
            Set(value As Boolean)
                _enableFileService = value
            End Set
        End Property

        '启用访问服务的文件夹
        Public Property 文件服务文件夹 As String
            Get
                Return _fileServiceFolder
            End Get
            Set(value As String)
                _fileServiceFolder = value
            End Set
        End Property

        Public Property 启用请求重定向 As Boolean
            Get
                Return _enableRedirect
            End Get
            Set(value As Boolean)
                _enableRedirect = value
                ' Setting False calls Server.StopRedirect on every assignment, even when redirect
                ' was already off. Setting True only records the flag.
                If Not _enableRedirect Then
                    Server.StopRedirect()
                End If
            End Set
        End Property

        Public Property 串口通讯 As 串口通讯
            Get
                Return SerialPort
            End Get
            Set(value As 串口通讯)
                SerialPort = value
            End Set
        End Property

        Public Property 请求重定向URL或IP As String
            Get
                Return _redirectHost
            End Get
            Set(value As String)
                _redirectHost = value
            End Set
        End Property

        Public Property 请求重定向端口 As Integer
            Get
                Return _redirectPort
            End Get
            Set(value As Integer)
                _redirectPort = value
            End Set
        End Property

        <DefaultValue(False)>
        Public Property 启用单IP调用限制 As Boolean
            Get
                Return _limitSingleIp
            End Get
            Set(value As Boolean)
                ' Side effects run only when the value actually changes; assigning the current
                ' value again only stores it. Turning the limit on starts
                ' Server.RemoveExpiredRequests on a background task without waiting for it.
                ' Turning it off blocks the calling thread for 30 ms.
                Dim changed As Boolean = Not (_limitSingleIp = value)
                _limitSingleIp = value
                If changed Then
                    If _limitSingleIp Then
                        Task.Factory.StartNew(AddressOf Server.RemoveExpiredRequests)
                    Else
                        Threading.Thread.Sleep(30)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gives Friend code read and write access to DefaultEncoding through this instance.
        ''' </summary>
        Friend Function GetEncoding() As Encoding
            Return DefaultEncoding
        End Function

        Friend Sub SetEncoding(value As Encoding)
            DefaultEncoding = value
        End Sub

        ''' <summary>
        ''' This default matches the constructor's "OtherAPI", so the two must change together or
        ''' the grid will mark a fresh instance as modified.
        ''' </summary>
        <DefaultValue("OtherAPI")>
        Public Property 站点名称 As String
            Get
                Return _siteName
            End Get
            Set(value As String)
                ' A name that fails ValidateSiteName throws an exception and leaves _siteName
                ' unchanged.
                If Not ValidateSiteName(value) Then
                    Throw New Exception("" & _defaultSiteName)
                Else
                    _siteName = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Converts name with CStr and compares it with each single character of _defaultSiteName,
        ''' rejecting it on any match. As a result, only a one-character name equal to one of those
        ''' characters can be rejected, and a name of two or more characters always passes.
        ''' </summary>
        Friend Shared Function ValidateSiteName(name As Object) As Boolean
            Dim chars As String = _defaultSiteName
            For i As Integer = 0 To chars.Length - 1
                If CStr(chars.Chars(i)) = CStr(name) Then
                    Return False
                End If
            Next
            Return True
        End Function
    End Class
End Class
End Namespace

' Call holders of CalteVia (CalteVia.请求解析.vb, .自动WebAPI和UDP请求.vb, .APIMehods.方法文档.vb); see Holders.vb for the form. Nested
' in the class, so they reach the private fields and methods the calls stand for. README
' "ZENRILIN: hidden strings and proxy sites" lists the slots whose target can't be told.
Imports System.Net
Imports System.Reflection

Namespace ZENRILIN
    Partial Public Class CalteVia

#Region "Requests over HTTP (CalteVia.请求解析.vb, .APIMehods.方法文档.vb)"
        ''' <summary>ReadRequestPath: the path of the request's address.</summary>
        Private NotInheritable Class RequestPathReader
            Friend Shared ReadOnly ReadRequestPath As Func(Of CalteVia, HttpListenerContext, String) = Function(s, c) s.ReadRequestPath(c)
            Friend Shared Function Invoke(s As CalteVia, c As HttpListenerContext, slot As Func(Of CalteVia, HttpListenerContext, String)) As String
                Return slot(s, c)
            End Function
        End Class

        ''' <summary>APIMehods.BuildMethodDoc: fills the method's documentation blocks.</summary>
        Private NotInheritable Class MethodDocBuilder
            Friend Shared ReadOnly BuildMethodDoc As Action(Of APIMehods) = Sub(m) m.BuildMethodDoc()
            Friend Shared Sub Invoke(m As APIMehods, slot As Action(Of APIMehods))
                slot(m)
            End Sub
        End Class

        ''' <summary>The 说明 of a parameter's API参数 attribute, or Nothing.</summary>
        Private NotInheritable Class ParameterDescriptionReader
            Friend Shared ReadOnly Description As Func(Of APIMehods, ParameterInfo, String) =
                Function(m, p) p.GetCustomAttributes(GetType(API参数), True).Cast(Of API参数)().Select(Function(a) a.说明).FirstOrDefault()
            Friend Shared Function Invoke(m As APIMehods, p As ParameterInfo, slot As Func(Of APIMehods, ParameterInfo, String)) As String
                Return slot(m, p)
            End Function
        End Class
#End Region

#Region "Auto property APIs over UDP (CalteVia.自动WebAPI和UDP请求.vb)"
        Private NotInheritable Class AutoPropertyApiReader
            Friend Shared ReadOnly AutoPropertyApi As Func(Of CalteVia, 自动属性API) = Function(s) s._autoPropertyApi
            Friend Shared Function Invoke(s As CalteVia, slot As Func(Of CalteVia, 自动属性API)) As 自动属性API
                Return slot(s)
            End Function
        End Class

        Private NotInheritable Class AutoPropertyItemsReader
            Friend Shared ReadOnly Items As Func(Of 自动属性API, Object) = Function(a) a.Items()
            Friend Shared Function Invoke(a As 自动属性API, slot As Func(Of 自动属性API, Object)) As Object
                Return slot(a)
            End Function
        End Class

        Private NotInheritable Class AutoWebApisReader
            Friend Shared ReadOnly AutoWebApis As Func(Of CalteVia, List(Of 自动WebAPI)) = Function(s) s._autoWebApis
            Friend Shared Function Invoke(s As CalteVia, slot As Func(Of CalteVia, List(Of 自动WebAPI))) As List(Of 自动WebAPI)
                Return slot(s)
            End Function
        End Class

        ''' <summary>Texts of the request: bytes as text, a value as text, an exception's full text.</summary>
        Private NotInheritable Class RequestTexts
            Friend Shared ReadOnly BytesAsText As Func(Of Object, String) = Function(b) DefaultEncoding.GetString(DirectCast(b, Byte()))
            Friend Shared ReadOnly ValueAsText As Func(Of Object, String) = Function(v) CStr(v)
            Friend Shared ReadOnly ExceptionText As Func(Of Object, String) = Function(ex) ex.ToString()
            Friend Shared Function Invoke(o As Object, slot As Func(Of Object, String)) As String
                Return slot(o)
            End Function
        End Class

        Private NotInheritable Class TextEncoder
            Friend Shared ReadOnly GetBytes As Func(Of String, Byte()) = Function(s) DefaultEncoding.GetBytes(s)
            Friend Shared Function Invoke(s As String, slot As Func(Of String, Byte())) As Byte()
                Return slot(s)
            End Function
        End Class

        ''' <summary>The request's bytes before they are read as text: can't be told, passed on unchanged.</summary>
        Private NotInheritable Class RequestBytesFilter
            Friend Shared ReadOnly PassThrough As Func(Of Byte(), Byte()) = Function(b) b
            Friend Shared Function Invoke(b As Byte(), slot As Func(Of Byte(), Byte())) As Byte()
                Return slot(b)
            End Function
        End Class

        ''' <summary>Whether a text holds a separator, ignoring case when asked.</summary>
        Private NotInheritable Class SeparatorFinder
            Friend Shared ReadOnly Contains As Func(Of String, String, Boolean, Boolean) =
                Function(s, part, ignoreCase) s.IndexOf(part, If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)) >= 0
            Friend Shared Function Invoke(s As String, part As String, ignoreCase As Boolean, slot As Func(Of String, String, Boolean, Boolean)) As Boolean
                Return slot(s, part, ignoreCase)
            End Function
        End Class

        ''' <summary>The text before (Before) or after (After) the first separator.</summary>
        Private NotInheritable Class SeparatorSplitter
            Friend Shared ReadOnly Before As Func(Of String, String, String) = Function(s, sep) s.Substring(0, s.IndexOf(sep, StringComparison.Ordinal))
            Friend Shared ReadOnly After As Func(Of String, String, String) = Function(s, sep) s.Substring(s.IndexOf(sep, StringComparison.Ordinal) + sep.Length)
            Friend Shared Function Invoke(s As String, sep As String, slot As Func(Of String, String, String)) As String
                Return slot(s, sep)
            End Function
        End Class

        ''' <summary>
        ''' The value an auto property API answers: the [自动WebAPI] property of that name on the
        ''' object registered under that host name (RegisterWebApis collects them), as its text
        ''' unless it is bytes; Nothing when there is none.
        ''' </summary>
        Private NotInheritable Class AutoPropertyValueReader
            Friend Shared ReadOnly ReadValue As Func(Of CalteVia, String, String, Object) =
                Function(s, host, member)
                    For Each api In s.GetAutoWebApis()
                        If api.宿主对象名称 = host AndAlso api.TargetProperty.Name = member Then
                            ' The handler sends text or bytes, so any other value is answered as its text (a guess).
                            Dim v = api.TargetProperty.GetValue(api.HostObject)
                            Return If(v Is Nothing OrElse TypeOf v Is Byte(), v, CStr(v))
                        End If
                    Next
                    Return Nothing
                End Function
            Friend Shared Function Invoke(s As CalteVia, host As String, member As String, slot As Func(Of CalteVia, String, String, Object)) As Object
                Return slot(s, host, member)
            End Function
        End Class

        Private NotInheritable Class UdpReader
            Friend Shared ReadOnly GetUdp As Func(Of CalteVia, Object) = Function(s) s.UDP
            Friend Shared Function Invoke(s As CalteVia, slot As Func(Of CalteVia, Object)) As Object
                Return slot(s)
            End Function
        End Class

        ''' <summary>Sends the answer back to the UDP client that asked.</summary>
        Private NotInheritable Class UdpReplySender
            Friend Shared ReadOnly Send As Action(Of Object, Byte(), String, Integer) = Sub(udp, data, client, channel) DirectCast(udp, 网络.Socket传输_Udp.客户端).发送(data, client)
            Friend Shared Sub Invoke(udp As Object, data As Byte(), client As String, channel As Integer, slot As Action(Of Object, Byte(), String, Integer))
                slot(udp, data, client, channel)
            End Sub
        End Class

        ''' <summary>Reports an error message to the debug output (the sink can't be told).</summary>
        Private NotInheritable Class ErrorReporter
            Friend Shared ReadOnly DebugOutput As Action(Of String, String, String, Object) = Sub(message, title, separator, detail) Debug.WriteLine(message)
            Friend Shared Sub Invoke(message As String, title As String, separator As String, detail As Object, slot As Action(Of String, String, String, Object))
                slot(message, title, separator, detail)
            End Sub
        End Class
#End Region

    End Class
End Namespace

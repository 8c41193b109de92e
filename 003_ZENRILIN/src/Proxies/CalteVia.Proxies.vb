' Call holders of CalteVia (CalteVia.请求解析.vb, .自动WebAPI和UDP请求.vb, .APIMehods.方法文档.vb); see Holders.vb for the form. Nested
' in the class, so they reach the private fields and methods the calls stand for. README
' "ZENRILIN: hidden strings and proxy sites" lists the slots whose target can't be told.
Imports System.Net
Imports System.Reflection

Namespace ZENRILIN
    Partial Public Class CalteVia

#Region "Requests over HTTP (CalteVia.请求解析.vb, .APIMehods.方法文档.vb)"
        ''' <summary>ReadRequestPath: the path of the request's address.</summary>
        Private NotInheritable Class ElmHolder2
            Friend Shared ReadOnly [Default] As Func(Of CalteVia, HttpListenerContext, String) = Function(s, c) s.ReadRequestPath(c)
            Friend Shared Function KMPqk3wUM(s As CalteVia, c As HttpListenerContext, slot As Func(Of CalteVia, HttpListenerContext, String)) As String
                Return slot(s, c)
            End Function
        End Class

        ''' <summary>APIMehods.BuildMethodDoc: fills the method's documentation blocks.</summary>
        Private NotInheritable Class InstanceHolder0792
            Friend Shared ReadOnly Slot06 As Action(Of APIMehods) = Sub(m) m.BuildMethodDoc()
            Friend Shared Sub KMPqk3wUM(m As APIMehods, slot As Action(Of APIMehods))
                slot(m)
            End Sub
        End Class

        ''' <summary>The 说明 of a parameter's API参数 attribute, or Nothing.</summary>
        Private NotInheritable Class CursorTheme
            Friend Shared ReadOnly Primary As Func(Of APIMehods, ParameterInfo, String) =
                Function(m, p) p.GetCustomAttributes(GetType(API参数), True).Cast(Of API参数)().Select(Function(a) a.说明).FirstOrDefault()
            Friend Shared Function KMPqk3wUM(m As APIMehods, p As ParameterInfo, slot As Func(Of APIMehods, ParameterInfo, String)) As String
                Return slot(m, p)
            End Function
        End Class
#End Region

#Region "Auto property APIs over UDP (CalteVia.自动WebAPI和UDP请求.vb)"
        Private NotInheritable Class InstanceHolder0762
            Friend Shared ReadOnly Instance As Func(Of CalteVia, 自动属性API) = Function(s) s._autoPropertyApi
            Friend Shared Function KMPqk3wUM(s As CalteVia, slot As Func(Of CalteVia, 自动属性API)) As 自动属性API
                Return slot(s)
            End Function
        End Class

        Private NotInheritable Class SingletonHolder060
            Friend Shared ReadOnly Slot01 As Func(Of 自动属性API, Object) = Function(a) a.Items()
            Friend Shared Function KMPqk3wUM(a As 自动属性API, slot As Func(Of 自动属性API, Object)) As Object
                Return slot(a)
            End Function
        End Class

        Private NotInheritable Class ContactBook
            Friend Shared ReadOnly Primary As Func(Of CalteVia, List(Of 自动WebAPI)) = Function(s) s._autoWebApis
            Friend Shared Function KMPqk3wUM(s As CalteVia, slot As Func(Of CalteVia, List(Of 自动WebAPI))) As List(Of 自动WebAPI)
                Return slot(s)
            End Function
        End Class

        ''' <summary>Texts of the request: bytes as text, a value as text, an exception's full text.</summary>
        Private NotInheritable Class IntOps
            Friend Shared ReadOnly Temporary As Func(Of Object, String) = Function(b) DefaultEncoding.GetString(DirectCast(b, Byte()))
            Friend Shared ReadOnly Alternate As Func(Of Object, String) = Function(v) CStr(v)
            Friend Shared ReadOnly Pending As Func(Of Object, String) = Function(ex) ex.ToString()
            Friend Shared Function KMPqk3wUM(o As Object, slot As Func(Of Object, String)) As String
                Return slot(o)
            End Function
        End Class

        Private NotInheritable Class BravoHolder
            Friend Shared ReadOnly Cached As Func(Of String, Byte()) = Function(s) DefaultEncoding.GetBytes(s)
            Friend Shared Function KMPqk3wUM(s As String, slot As Func(Of String, Byte())) As Byte()
                Return slot(s)
            End Function
        End Class

        ''' <summary>The request's bytes before they are read as text: can't be told, passed on unchanged.</summary>
        Private NotInheritable Class InstanceHolder0262
            Friend Shared ReadOnly Slot01 As Func(Of Byte(), Byte()) = Function(b) b
            Friend Shared Function KMPqk3wUM(b As Byte(), slot As Func(Of Byte(), Byte())) As Byte()
                Return slot(b)
            End Function
        End Class

        ''' <summary>Whether a text holds a separator, ignoring case when asked.</summary>
        Private NotInheritable Class KilnHolder2
            Friend Shared ReadOnly Pending As Func(Of String, String, Boolean, Boolean) =
                Function(s, part, ignoreCase) s.IndexOf(part, If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)) >= 0
            Friend Shared Function KMPqk3wUM(s As String, part As String, ignoreCase As Boolean, slot As Func(Of String, String, Boolean, Boolean)) As Boolean
                Return slot(s, part, ignoreCase)
            End Function
        End Class

        ''' <summary>The text before (Tertiary) or after (Secondary) the first separator.</summary>
        Private NotInheritable Class PathJoinOps
            Friend Shared ReadOnly Tertiary As Func(Of String, String, String) = Function(s, sep) s.Substring(0, s.IndexOf(sep, StringComparison.Ordinal))
            Friend Shared ReadOnly Secondary As Func(Of String, String, String) = Function(s, sep) s.Substring(s.IndexOf(sep, StringComparison.Ordinal) + sep.Length)
            Friend Shared Function KMPqk3wUM(s As String, sep As String, slot As Func(Of String, String, String)) As String
                Return slot(s, sep)
            End Function
        End Class

        ''' <summary>
        ''' The value an auto property API answers: the [自动WebAPI] property of that name on the
        ''' object registered under that host name (RegisterWebApis collects them), as its text
        ''' unless it is bytes; Nothing when there is none.
        ''' </summary>
        Private NotInheritable Class SpamFilter
            Friend Shared ReadOnly Primary As Func(Of CalteVia, String, String, Object) =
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
            Friend Shared Function KMPqk3wUM(s As CalteVia, host As String, member As String, slot As Func(Of CalteVia, String, String, Object)) As Object
                Return slot(s, host, member)
            End Function
        End Class

        Private NotInheritable Class SpruceHolder2
            Friend Shared ReadOnly [Default] As Func(Of CalteVia, Object) = Function(s) s.UDP
            Friend Shared Function KMPqk3wUM(s As CalteVia, slot As Func(Of CalteVia, Object)) As Object
                Return slot(s)
            End Function
        End Class

        ''' <summary>Sends the answer back to the UDP client that asked.</summary>
        Private NotInheritable Class nQwIrrToMvoKositMan
            Friend Shared ReadOnly Slot01 As Action(Of Object, Byte(), String, Integer) = Sub(udp, data, client, channel) DirectCast(udp, 网络.Socket传输_Udp.客户端).发送(data, client)
            Friend Shared Sub KMPqk3wUM(udp As Object, data As Byte(), client As String, channel As Integer, slot As Action(Of Object, Byte(), String, Integer))
                slot(udp, data, client, channel)
            End Sub
        End Class

        ''' <summary>Reports an error message to the debug output (the sink can't be told).</summary>
        Private NotInheritable Class InstanceHolder120
            Friend Shared ReadOnly SharedInstance01 As Action(Of String, String, String, Object) = Sub(message, title, separator, detail) Debug.WriteLine(message)
            Friend Shared Sub KMPqk3wUM(message As String, title As String, separator As String, detail As Object, slot As Action(Of String, String, String, Object))
                slot(message, title, separator, detail)
            End Sub
        End Class
#End Region

    End Class
End Namespace

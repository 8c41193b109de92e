' Rebuilds the web API registry and the server description by scanning every loaded type that
' carries a WebAPI attribute. Each type that passes the host filter gets flags set on its
' attribute object from its authentication and token attributes. It then gets a new WebAPI entry,
' whose node path may come from the attribute or from a text file, and a class record in the
' server info. Its methods are loaded through LoadApiMethods. A stored handler, when present, is
' invoked last.
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Class CalteVia

    Private Sub BuildApiList()
        ' Clearing first makes each call replace earlier results instead of appending duplicates.
        Me._webApis.Clear()

        With Me._serverInfo
            Dim lp = Dns.GetHostName()
            Dim p3p = NetworkTool.GetIP()
            ' When GetIP returns Nothing the external address becomes an empty string.
            Dim lp2 = If(p3p Is Nothing, "", p3p.外网IP地址)
            ._内网IP地址 = If(lp, "")
            ._外网IP地址 = If(lp2, "")
            ._端口 = Me.Port
            ._服务端名称 = Application.ProductName
            ._服务端版本 = Application.ProductVersion
            ._启用文件服务 = If(Not Me.配置.启用文件服务, "静用", "启用")
            ._文件服务路径 = If(Not Me.配置.启用文件服务, Me.配置.文件服务文件夹, "")
            ._允许跨域访问 = If(Me.配置.允许跨域访问, "启用", "静用")
            ._API类.清空()
        End With

        For Each t As Type In AppDomain.CurrentDomain.GetAssemblies().SelectMany(Function(a) a.GetTypes())
            Dim attrs = t.GetCustomAttributes(GetType(WebAPI), True)
            If attrs Is Nothing OrElse attrs.Length = 0 Then Continue For

            Dim n = DirectCast(attrs(0), WebAPI)

            ' With a host name set, only types whose identifier matches it ignoring case are kept,
            ' so "Api" matches "API". Types without an identifier are then skipped.
            If Me._hostName IsNot Nothing Then
                If n._identifier Is Nothing Then Continue For
                If Me._hostName.ToLower() <> n._identifier.ToLower() Then Continue For
            End If

            Dim w As WebAPI = Nothing

            ' Any authentication attribute marks the attribute instance n as loaded.
            Dim auths = DirectCast(t.GetCustomAttributes(GetType(身份验证), True), 身份验证())
            If auths IsNot Nothing AndAlso auths.Length <> 0 Then
                n._isLoaded = True
            End If

            Dim tokens = t.GetCustomAttributes(GetType(令牌系统.验证令牌), True)
            If tokens IsNot Nothing AndAlso tokens.Length <> 0 Then
                ' DS时效令牌 sets _isRunning and DS密钥令牌 sets _isInitialized; both can be set, and both
                ' are copied onto w further down.
                For Each token As 令牌系统.验证令牌 In tokens
                    Dim tokenType = token._tokenType
                    If tokenType = 令牌系统.令牌类型.DS时效令牌 Then
                        n._isRunning = True
                    ElseIf tokenType = 令牌系统.令牌类型.DS密钥令牌 Then
                        n._isInitialized = True
                    End If
                Next
            End If

            If w Is Nothing Then
                w = New WebAPI()
                w._owner = Me
                ' The type name is the default route; the steps below may override the node path.
                w._routePath = t.Name

                If n.节点路径 IsNot Nothing AndAlso n.节点路径.Trim().Length <> 0 Then
                    w.节点路径 = n.节点路径.Trim()
                End If

                If n.从文本文件获取节点路径 IsNot Nothing AndAlso n.从文本文件获取节点路径.Trim().Length <> 0 Then
                    Dim filePath = n.从文本文件获取节点路径.Trim()
                    Try
                        If File.Exists(filePath) Then
                            ' The file is read as UTF-8, one marker is stripped, and the text is
                            ' split on carriage returns. A line whose text before the separator
                            ' marker equals the route path ignoring case supplies the node path.
                            ' Later matches override earlier ones.
                            Dim lines = File.ReadAllText(filePath, Encoding.UTF8).Replace("[522]", "").Split(ControlChars.Cr)
                            For Each line In lines
                                If line.Contains("[1034]") Then
                                    If line.Substring(0, line.IndexOf("[1034]")).ToLower().Trim() = w._routePath.ToLower() Then
                                        Dim path = line.Substring(line.IndexOf("[1034]") + 1).Trim()
                                        ' Slashes are trimmed at both ends, so "/a/b/" becomes
                                        ' "a/b". An empty result stops the scan and keeps the
                                        ' previous path.
                                        path = path.Replace("[384]", "[378]").Trim("/"c)
                                        If path.Length = 0 Then Exit For
                                        w.节点路径 = path
                                    End If
                                End If
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                End If

                w.隐藏 = n.隐藏
                w.说明 = n.说明
                w.作为分布式节点 = n.作为分布式节点
                w._isInitialized = n._isInitialized
                w._isRunning = n._isRunning
                Me._webApis.Add(w)

                ' 2019-05-10 生成api列表
                Dim v As New API类信息 With {._类名称 = w._routePath, ._别名 = w.节点路径, .类 = t, ._API列表 = New List(Of API信息)}
                ' The route path becomes the class name and the final node path its alias.
                Me._serverInfo._API类.添加(v, False)
            End If

            Me.LoadApiMethods(Nothing, w, t)
        Next

        Try
            If Me._handlerMethod Is Nothing Then Return
            ' The handler is called with no arguments on the cached value. Any exception is
            ' discarded, so the list built above is kept.
            Me._handlerMethod.Invoke(Me._cachedValue, Nothing)
        Catch ex As Exception
        End Try
    End Sub

End Class

End Namespace

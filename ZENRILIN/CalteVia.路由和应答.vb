' Matches request URLs against the registered _webApis routes and writes text or byte responses to
' an HttpListenerContext. NormalizePath and ResolveRoute both order the routes longest first and
' test the part of the URL before the first "}" against them, so a longer route wins over a
' shorter one sharing its prefix. ResolveRoute returns the matched route, while NormalizePath
' returns the URL with that route's text removed. The two writers close the output stream on empty
' input or on error, and otherwise only when CloseTheConnection is true.
Imports System.Net
Imports System.Text

Namespace ZENRILIN
Partial Public Class CalteVia

    Private Function HasSegment(ByVal Url As String) As Boolean
        ' Whitespace-only input returns False without scanning routes.
        If Url.Trim().Length = 0 Then Return False

        For Each webApi In _webApis
            ' Case is ignored, but slashes are not trimmed on either side.
            If webApi.Url.ToLower() = Url.ToLower() Then Return True
        Next

        Return False
    End Function

    Private Function NormalizePath(ByVal Url As String) As String
        Try

            ' URLs without "}" come back unchanged.
            If Url.Contains("}") Then
                ' The query part keeps the "}" itself and everything after it.
                Dim query As String = Url.Substring(Url.IndexOf("}"))
                Dim sortedApis As New List(Of WebAPI)
                ' Each route is inserted ahead of every route not longer than it, so index 0 holds
                ' the longest route (the later one on ties) and the list runs longest first.
                For Each webApi In _webApis
                    Dim pos As Integer = 0
                    While pos < sortedApis.Count AndAlso sortedApis(pos).Url.Length > webApi.Url.Length
                        pos += 1
                    End While
                    sortedApis.Insert(pos, webApi)
                Next

                Dim path As String = Url.Substring(0, Url.IndexOf("}"))
                ' With routes "api" and "api/users", the path "/Api/Users/" becomes "api/users"
                ' and matches "api/users" first, since it sorts ahead of "api".
                path = path.Trim("/"c).ToLower()
                For i As Integer = 0 To sortedApis.Count - 1
                    If path.StartsWith(sortedApis(i).Url.ToLower()) Then
                        ' Replace removes every occurrence of the route text, not only the leading
                        ' one. The fixed prefix and the query are joined around the rest, then
                        ' trimmed and lowercased, so the query is lowercased too.
                        Return ("<unreadable>" & path.Replace(sortedApis(i).Url.ToLower(), "") & query).Trim("/"c).ToLower()
                    End If
                Next

                ' No route is a prefix of the path, so the URL is kept as given.
                Return Url
            Else
                Return Url
            End If

        Catch ex As Exception
            ' Any exception falls back to the unmodified URL.
            Return Url
        End Try

    End Function

    Private Function ResolveRoute(ByVal Url As String) As String
        Try

            If Url.Contains("}") Then
                Dim sortedApis As New List(Of WebAPI)
                For Each webApi In _webApis
                    Dim pos As Integer = 0
                    While pos < sortedApis.Count AndAlso sortedApis(pos).Url.Length > webApi.Url.Length
                        pos += 1
                    End While
                    sortedApis.Insert(pos, webApi)
                Next

                Dim path As String = Url.Substring(0, Url.IndexOf("}"))
                path = path.Trim("/"c).ToLower()
                For i As Integer = 0 To sortedApis.Count - 1
                    ' The route's stored Url is returned with its own casing, not the request's.
                    If path.StartsWith(sortedApis(i).Url.ToLower()) Then Return sortedApis(i).Url
                Next

                Return Url
            Else
                Return Url
            End If

        Catch ex As Exception
            Return Url
        End Try

    End Function


    Private Sub WriteTextResponse(ByVal returnString As String, ByRef Httplistenercontext As HttpListenerContext, Optional ByVal CloseTheConnection As Boolean = True)
        Try
            If Httplistenercontext IsNot Nothing Then
                ' Nothing or empty text closes the stream without writing, whatever
                ' CloseTheConnection says.
                If returnString Is Nothing OrElse returnString.Length = 0 Then
                    Httplistenercontext.Response.OutputStream.Close()
                Else
                    Dim buffer As Byte() = DefaultEncoding.GetBytes(returnString)
                    If buffer IsNot Nothing Then
                        Httplistenercontext.Response.OutputStream.Write(buffer, 0, buffer.Length)
                        ' Leaving the stream open lets the caller write more to the same response.
                        If CloseTheConnection Then
                            Httplistenercontext.Response.OutputStream.Close()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' A failed write still closes the stream, and any error from that close is swallowed.
            Try
                If Httplistenercontext IsNot Nothing Then Httplistenercontext.Response.OutputStream.Close()
            Catch
            End Try
        End Try

    End Sub

    Private Sub WriteBinaryResponse(ByVal returnObj As Byte(), ByRef Httplistenercontext As HttpListenerContext, Optional ByVal CloseTheConnection As Boolean = True)
        Try
            If Httplistenercontext IsNot Nothing Then
                ' A Nothing or zero-length array closes the stream without writing.
                If returnObj IsNot Nothing AndAlso returnObj.Length <> 0 Then
                    Httplistenercontext.Response.OutputStream.Write(returnObj, 0, returnObj.Length)
                    If CloseTheConnection Then
                        Httplistenercontext.Response.OutputStream.Close()
                    End If
                Else
                    Httplistenercontext.Response.OutputStream.Close()
                End If
            End If
        Catch ex As Exception
            Try
                If Httplistenercontext IsNot Nothing Then Httplistenercontext.Response.OutputStream.Close()
            Catch
            End Try
        End Try

    End Sub

End Class
End Namespace

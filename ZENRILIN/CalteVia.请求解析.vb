' Turns an incoming HTTP request into a 查询 by reading its path. The text before the first
' separator becomes the API method name, and the rest becomes parameter pairs. Names are resolved
' against the methods of each WebAPI in _webApis. ParseRequest calls FindMethod, and
' ExtractRouteName repeats the same case-insensitive lookup but returns the method's parameter
' block. Every function catches exceptions and answers Nothing, so callers must check for Nothing.
Imports System.Net

Namespace ZENRILIN
    Partial Public Class CalteVia

        Private Function ParseRequest(ByVal context As HttpListenerContext) As 查询
            Try
                ' The path is read through RequestPathReader. A blank path gives an empty 查询
                ' rather than Nothing, so an empty request stays distinguishable from a failed
                ' parse.
                Dim url As String = RequestPathReader.Invoke(Me, context, RequestPathReader.ReadRequestPath)

                If Len(Trim(url)) = 0 Then
                    Return New 查询
                End If

                Dim request As 查询
                request = New 查询

                Dim parameters As New List(Of 查询.参数)

                ' Only the text before the first occurrence of the separator from table entry 1128
                ' is the method name. Without that separator, the whole trimmed path is the name.
                If url.Contains(SlotHolder107.Invoke(1128, SlotHolder107.Table)) Then
                    request.API方法名称 = url.Substring(0, url.IndexOf(SlotHolder107.Invoke(1128, SlotHolder107.Table)))?.Trim()
                Else
                    request.API方法名称 = Trim(url)
                End If

                ' An unknown name leaves _apiMethodInfo as Nothing, but the request is still built
                ' and returned.
                request._apiMethodInfo = FindMethod(request.API方法名称)

                If url.Contains(SlotHolder107.Invoke(1128, SlotHolder107.Table)) Then

                    ' The remainder starts one character past the start of the first separator, so
                    ' any later occurrences stay in the parameter text.
                    url = url.Substring(url.IndexOf(SlotHolder107.Invoke(1128, SlotHolder107.Table)) + 1)

                    ' When entry 1028's text appears, the remainder is split on '&' and each
                    ' non-blank piece is parsed on its own. Otherwise the whole remainder is
                    ' treated as a single pair.
                    If url.Contains(SlotHolder107.Invoke(1028, SlotHolder107.Table)) Then

                        Dim pairs() As String = url.Split(New Char() {"&"c})

                        Dim lastIndex As Integer = pairs.Length - 1

                        For index As Integer = 0 To lastIndex
                            Dim pair As String = pairs(index)

                            If Len(Trim(pair)) <> 0 Then
                                If pair.Contains(SlotHolder107.Invoke(1034, SlotHolder107.Table)) Then

                                    ' Cutting at the first key/value separator (entry 1034) trims
                                    ' the name but not the value, and later separators stay in the
                                    ' value: for 'a', sep, 'b', sep, 'c' the name is 'a' and the
                                    ' value is 'b', sep, 'c'.
                                    parameters.Add(New 查询.参数(Trim(pair.Substring(0, pair.IndexOf(SlotHolder107.Invoke(1034, SlotHolder107.Table)))), pair.Substring(pair.IndexOf(SlotHolder107.Invoke(1034, SlotHolder107.Table)) + 1)))

                                ElseIf Len(Trim(pair)) <> 0 Then

                                    ' A piece without the key/value separator is kept as a
                                    ' nameless parameter whose value is the untrimmed piece.
                                    parameters.Add(New 查询.参数("", pair))

                                End If
                            End If
                        Next

                    Else

                        Dim singlePair As String = url

                        If singlePair.Contains(SlotHolder107.Invoke(1034, SlotHolder107.Table)) Then

                            parameters.Add(New 查询.参数(Trim(singlePair.Substring(0, singlePair.IndexOf(SlotHolder107.Invoke(1034, SlotHolder107.Table)))), singlePair.Substring(singlePair.IndexOf(SlotHolder107.Invoke(1034, SlotHolder107.Table)) + 1)))

                        ElseIf Len(Trim(singlePair)) <> 0 Then

                            parameters.Add(New 查询.参数("", singlePair))

                        End If

                    End If

                End If

                ' 参数列表 is assigned only when at least one pair was parsed; otherwise it keeps
                ' whatever the 查询 constructor gave it.
                If parameters.Count <> 0 Then
                    request.参数列表 = parameters.ToArray()
                End If

                Return request

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Private Function FindMethod(ByVal name As String) As APIMehods

            Try
                If name Is Nothing Then
                    Return Nothing
                End If

                If Len(Trim(name)) = 0 Then
                    Return Nothing
                End If

                Dim lastApi As Integer = _webApis.Count - 1

                For apiIndex As Integer = 0 To lastApi
                    Dim api As WebAPI = _webApis(apiIndex)

                    Dim lastMethod As Integer = api._methods.Count - 1

                    For methodIndex As Integer = 0 To lastMethod
                        Dim method As APIMehods = api._methods(methodIndex)

                        ' Both sides are lowercased, so matching ignores case. The first match,
                        ' scanning APIs and then their methods in list order, wins, and later
                        ' duplicates are never reached.
                        If NameReader.Run(method.Description, NameReader.AsText).ToLower() = name.ToLower() Then
                            Return method
                        End If
                    Next
                Next

                Return Nothing

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Private Function ExtractRouteName(ByVal route As String) As String

            Try
                If route Is Nothing Then
                    Return Nothing
                End If

                If Len(Trim(route)) = 0 Then
                    Return Nothing
                End If

                ' Routes must start with the text from entry 1134. The next line then drops
                ' exactly one leading character before the name.
                If Not route.StartsWith(SlotHolder107.Invoke(1134, SlotHolder107.Table)) Then
                    Return Nothing
                End If

                Dim name As String = route.Substring(1)

                If name.Contains(SlotHolder107.Invoke(1128, SlotHolder107.Table)) Then
                    name = name.Substring(0, name.IndexOf(SlotHolder107.Invoke(1128, SlotHolder107.Table)))
                End If

                Dim lastApi As Integer = _webApis.Count - 1

                For apiIndex As Integer = 0 To lastApi
                    Dim api As WebAPI = _webApis(apiIndex)

                    Dim lastMethod As Integer = api._methods.Count - 1

                    For methodIndex As Integer = 0 To lastMethod
                        Dim method As APIMehods = api._methods(methodIndex)

                        If NameReader.Run(method.Description, NameReader.AsText).ToLower() = name.ToLower() Then
                            ' The method's doc is built through MethodDocBuilder only when its
                            ' parameter block is still null or blank, before that block is read.
                            If method.ParameterBlock Is Nothing OrElse Len(Trim(method.ParameterBlock)) = 0 Then
                                MethodDocBuilder.Invoke(method, MethodDocBuilder.BuildMethodDoc)
                            End If

                            ' The result is the method's parameter block, not its name. Unknown
                            ' names fall through to Nothing.
                            Return NameReader.Run(method, NameReader.ParameterBlock)
                        End If
                    Next
                Next

                Return Nothing

            Catch ex As Exception
                Return Nothing
            End Try

        End Function
    End Class
End Namespace

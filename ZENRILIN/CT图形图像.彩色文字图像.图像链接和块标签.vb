' Recognises and parses single lines of marked-up text for the colour text image. The predicates
' trim and upper-case a line and remove closing paragraph tags. They then test whether it starts
' an image link, a block or a line element, or equals a block end exactly. The two getters split
' an image line into source, description and title, and _GetLinksImg also resolves a picture.
' Parse errors are swallowed, so callers get a partly filled object or False instead of an
' exception.
Namespace ZENRILIN
Partial Friend Class CT图形图像
    Partial Public Class 彩色文字图像
        Private Function _GetLinkImg(ByVal S As String) As 图像链接
            Try
                Dim wImg As New 图像链接
                Try
                    ' Paragraph tags are removed in both cases before the prefix test, so an image
                    ' line wrapped in <P>...</P> is still recognised.
                    Dim aStr As String = Trim(S).Replace("</P>", "").Replace("</p>", "").Replace("<P>", "").Replace("</P>", "")
                    Do While aStr.Contains("</P>")
                        aStr = aStr.Replace(">", "")
                    Loop
                    If UCase(aStr).StartsWith("<IMG SRC") Then     '是关联图片
                        With wImg
                            If aStr.Contains("纯文本") Then
                                Dim wINI() As String = aStr.Split(","c)
                                ' The 纯文本 form is comma separated, and position 9 skips the eight
                                ' characters of "<IMG SRC": "<IMG SRC logo,caption" gives Source "
                                ' logo", untrimmed, and Description "caption".
                                .Source = Mid(wINI(0), 9)
                                ' If there is no comma, wINI(1) throws and the inner Catch returns
                                ' the object with only Source set.
                                .Description = Trim(wINI(1))
                                If UCase(.Description).StartsWith("<IMG />") Then
                                    .Description = Mid(.Description, 8)
                                End If
                                .Title = GetLinktip(wINI)
                            Else
                                ' Without 纯文本, the whole trimmed remainder after the prefix is the
                                ' source.
                                .Source = Trim(Mid(aStr, 9))
                            End If
                        End With
                    End If
                Catch ex As Exception
                End Try
                Return wImg
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Private Function _IsLinksImg(ByVal S As String) As Boolean
            Try
                ' UCase runs before the replacements, so lower-case closing tags are removed too.
                ' A leading <P> is not removed, so "<P><IMG SRC x" returns False here while the
                ' getters accept it.
                _IsLinksImg = Trim(UCase(S)).Replace("</P>", "").Replace("</P>", "").StartsWith("<IMG SRC")
            Catch ex As Exception
                _IsLinksImg = False
            End Try
        End Function
        Private Function _Is块(ByVal S As String) As Boolean
            Try
                _Is块 = Trim(UCase(S)).Replace("</P>", "").Replace("</P>", "").StartsWith("<块>")
            Catch ex As Exception
                _Is块 = False
            End Try
        End Function
        Private Function _Is块End(ByVal S As String) As Boolean
            Try
                ' Unlike _Is块, this needs an exact match, so any trailing text makes it False.
                _Is块End = Trim(UCase(S)).Replace("</P>", "").Replace("</P>", "") = "<块/>"
            Catch ex As Exception
                _Is块End = False
            End Try
        End Function
        ''' <summary>
        ''' Unlike _GetLinkImg, this also fills Picture.
        ''' </summary>
        Private Function _GetLinksImg(ByVal S As String) As 图像链接
            Dim wIMG As 图像链接
            Dim Str As String
            Dim wINI() As String
            Try
                wIMG = New 图像链接
                Try
                    Str = Trim(S).Replace("</P>", "").Replace("</p>", "").Replace("<P>", "").Replace("</P>", "")
                    Do While Str.Contains("</P>")
                        Str = Str.Replace(">", "")
                    Loop
                    If UCase(Str).StartsWith("<IMG SRC") Then
                        With wIMG
                            If Str.Contains("纯文本") Then
                                wINI = Str.Split(","c)
                                .Source = Mid(wINI(0), 9)
                                ' Picture is resolved before the description is parsed, so it is
                                ' kept even when a missing comma stops the rest.
                                .Picture = 找到当前项目中的资源(.Source)
                                .Description = Trim(wINI(1))
                                If UCase(.Description).StartsWith("<IMG />") Then
                                    .Description = Mid(.Description, 8)
                                End If
                                .Title = GetLinktip(wINI)
                            Else
                                .Source = Trim(Mid(Str, 9))
                                .Picture = 找到当前项目中的资源(.Source)
                            End If
                        End With
                    End If
                Catch ex As Exception
                End Try
                Return wIMG
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Private Function _IsLineA(ByVal S As String) As Boolean
            Try
                If Trim(UCase(S)).Replace("</P>", "").Replace("</P>", "").StartsWith("<线条>") Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Class
End Namespace

' Classifies the tokens of an inline markup used by the colored text image and reads the font name
' out of a font token. Each check first normalizes the token the same way: trim, lowercase, then
' strip spaces, tabs and line breaks, so spacing and case never affect a match. IsCode combines
' the font checks here with the class's other tag checks to decide whether a token is markup.
Imports ZENRILIN
Namespace ZENRILIN

    Partial Class CT图形图像
#Region "彩色图像"
        Partial Public Class 彩色文字图像

            ''' <summary>
            ''' Matches any token whose normalized form begins with "$font"; a null token throws
            ''' inside the Try and so yields False.
            ''' </summary>
            Private Function _IsFont(ByVal S As String) As Boolean
                '是样式颜色 和 下划线　后面的值
                Try
                    If (S.Trim.ToLower.Replace(" ", "").Replace(" ", "").Replace(vbTab, "").Replace(vbCrLf, "").StartsWith("$font")) = False Then
                        Return False
                    End If
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' The whole normalized token must equal "}", so padded forms such as " }" match while
            ''' "}x" does not.
            ''' </summary>
            Private Function _IsFontEnd(ByVal S As String) As Boolean
                '前后的花括号
                Try
                    If (S.Trim.ToLower.Replace(" ", "").Replace(" ", "").Replace(vbTab, "").Replace(vbCrLf, "") = "}") = False Then
                        Return False
                    End If
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Function
            Private Function _GetFont(ByVal S As String) As String
                Dim da As String
                Try
                    da = S.Trim.ToLower.Replace(" ", "").Replace(" ", "").Replace(vbTab, "").Replace(vbCrLf, "")
                    If da.StartsWith("$font") Then
                        ' Skips the five characters of "$font", so " $font Sim Sun " becomes
                        ' "simsun": the name comes back lowercased with its inner spaces removed.
                        Return da.Substring(5)
                    Else
                        ' A token without the code, or a null one, falls back to the current font's name.
                        Return Me.字体.Name
                    End If
                Catch ex As Exception
                    Return Me.字体.Name
                End Try
            End Function
            Private Function IsCode(ByVal S As String) As Boolean
                Try
                    If _IsFont(S) OrElse _IsFontEnd(S) OrElse _IsColor(S) OrElse _IsColorEnd(S) OrElse
                        _IsBold(S) OrElse _IsBoldEnd(S) OrElse _IsItalic(S) OrElse _IsItalicEnd(S) OrElse
                        _IsUnderline(S) OrElse _IsUnderlineEnd(S) OrElse _IsLink(S) OrElse _IsLinkEnd(S) OrElse
                        _IsLinkEditor(S) OrElse _IsLinkEditorEnd(S) OrElse _Is调整控件(S) OrElse _IsLinkImg(S) OrElse
                        _IsLinksImg(S) OrElse _IsSImage(S) OrElse _IsImage(S) OrElse _IsOffsetX(S) OrElse
                        _IsOffsetY(S) OrElse _IsLineA(S) OrElse _IsLineB(S) OrElse _IsLineC(S) OrElse
                        _IsLineD(S) OrElse _IsCenterStart(S) OrElse _IsCenterEnd(S) OrElse _Is块(S) OrElse
                        _Is块End(S) Then
                        Return True
                    End If
                    Return False
                Catch ex As Exception
                    ' If any check throws, the token counts as markup rather than text.
                    Return True
                End Try
            End Function
        End Class
#End Region

    End Class

End Namespace

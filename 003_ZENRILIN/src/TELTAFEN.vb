Imports ZENRILIN
Namespace ZENRILIN

    Partial Class CT图形图像
#Region "彩色图像"
        Partial Public Class 彩色文字图像

            Private Function _IsFont(ByVal S As String) As Boolean
                '是样式颜色 和 下划线　后面的值
                Try
                    ' Spaces, tabs and CRLF pairs are removed anywhere in the token and case is
                    ' ignored, so "$ FONT x" matches. A null token lands in Catch and gives False.
                    If (S.Trim.ToLower.Replace(" ", "").Replace(" ", "").Replace(vbTab, "").Replace(vbCrLf, "").StartsWith("$font")) = False Then
                        Return False
                    End If
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Function
            Private Function _IsFontEnd(ByVal S As String) As Boolean
                '前后的花括号
                Try
                    ' Only a token that is exactly one "}" once whitespace is removed counts, so
                    ' "}}" does not.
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
                        ' Skips the five characters of "$font". For example, "$Font Sim Sun" gives
                        ' "simsun", lowercased and without spaces.
                        Return da.Substring(5)
                    Else
                        ' A token without the code, or a null one, falls back to the stored Tag.
                        Return Me.Tag
                    End If
                Catch ex As Exception
                    Return Me.Tag
                End Try
            End Function
            Private Function IsCode(ByVal S As String) As Boolean
                Try
                    If _IsCode01(S) OrElse _IsCode02(S) OrElse _IsCode03(S) OrElse _IsCode04(S) OrElse
                        _IsCode05(S) OrElse _IsCode06(S) OrElse _IsCode07(S) OrElse _IsCode08(S) OrElse
                        _IsCode07(S) OrElse _IsCode09(S) OrElse _IsCode10(S) OrElse _IsCode11(S) OrElse
                        _IsCode12(S) OrElse _IsCode13(S) OrElse _IsCode14(S) OrElse _IsCode15(S) OrElse
                        _IsCode16(S) OrElse _IsCode17(S) OrElse _IsCode18(S) OrElse _IsCode19(S) OrElse
                        _IsCode20(S) OrElse _IsCode21(S) OrElse _IsCode22(S) OrElse _IsCode23(S) OrElse
                        _IsCode24(S) OrElse _IsCode25(S) OrElse _IsCode26(S) OrElse _IsCode27(S) OrElse
                        _IsCode28(S) OrElse _IsCode29(S) Then
                        Return True
                    End If
                    Return False
                Catch ex As Exception
                    ' An exception in any check counts the token as code, not as plain text.
                    Return True
                End Try
            End Function
        End Class
#End Region

    End Class

End Namespace

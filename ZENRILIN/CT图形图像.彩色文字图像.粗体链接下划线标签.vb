' Recognises single markup tokens for a coloured text image and parses colour tokens. The boolean
' helpers test whether a token is an opening or closing bold, underline, link or "linkrbc" tag.
' The colour parser turns an rgb(...) token into a colour. Every helper catches exceptions and
' returns a default, either False or the class's 文字颜色, so a caller can test one token against each
' helper in turn.
Namespace ZENRILIN
Partial Friend Class CT图形图像
#Region "其它"

    Partial Public Class 彩色文字图像
#Region "私有方法"
        Private Function _GetColor(S As String) As System.Drawing.Color
            Try
                ' Normalises the token by trimming, lowercasing, stripping space characters and
                ' CRLF, and removing any "</@" marker.
                Dim 内容 = S.Trim.ToLower.Replace(" ", "").Replace(" ", "").Replace(vbCrLf, "").Replace("</@", "")
                ' Only tokens wrapped in "rgb(" and ")" with three or four comma-separated parts
                ' are parsed; anything else falls back to 文字颜色.
                If 内容.StartsWith("rgb(") AndAlso 内容.EndsWith(")") AndAlso (内容.Split({","c}).Length = 3 OrElse 内容.Split({","c}).Length = 4) Then
                    内容 = 内容.Substring(4, 内容.Length - 5)
                    ' For example, "rgb(10,20,30)" becomes "10,20,30", which splits into three
                    ' parts.
                    Dim 列表 = 内容.Split({","c})
                    Select Case 列表.Length
                        Case 3
                            For i = 0 To 2
                                If Not IsNumeric(列表(i)) Then
                                    Return Me.文字颜色
                                End If
                            Next
                            ' Three parts give an opaque colour, so "rgb(10,20,30)" becomes alpha
                            ' 255, red 10, green 20, blue 30.
                            Return System.Drawing.Color.FromArgb(255, CInt(列表(0)), CInt(列表(1)), CInt(列表(2)))
                        Case 4
                            For i = 0 To 3
                                If Not IsNumeric(列表(i)) Then
                                    Return Me.文字颜色
                                End If
                            Next
                            ' Four parts are read as alpha first, then red, green and blue.
                            Return System.Drawing.Color.FromArgb(CInt(列表(0)), CInt(列表(1)), CInt(列表(2)), CInt(列表(3)))
                    End Select
                Else
                    Return Me.文字颜色
                End If
            Catch ex As Exception
                ' Out-of-range components, where FromArgb throws, and Nothing input both end here
                ' and fall back to 文字颜色.
                Return Me.文字颜色
            End Try
        End Function

        '<b>
        Private Function _IsBold(S As String) As Boolean
            Try
                ' This is an exact match after trimming and lowercasing, so "<B>" counts but "<
                ' b>" does not.
                Return S.Trim.ToLower = "<b>"
            Catch ex As Exception
                Return False
            End Try
        End Function

        '</b>
        Private Function _IsBoldEnd(S As String) As Boolean
            Try
                Return S.Trim.ToLower = "</b>"
            Catch ex As Exception
                Return False
            End Try
        End Function

        '<Link>
        Private Function _IsLink(S As String) As Boolean
            Try
                ' Spaces are removed and only the prefix is checked, so "< Link >extra" still
                ' counts as an opening link.
                Return S.Trim.ToLower.Replace(" ", "").Replace(" ", "").StartsWith("<link>")
            Catch ex As Exception
                Return False
            End Try
        End Function

        '</Link>
        Private Function _IsLinkEnd(S As String) As Boolean
            Try
                ' Closing tags are matched exactly without removing inner spaces, unlike the
                ' opening tag.
                Return S.Trim.ToLower = "</link>"
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function _IsLinkEditor(S As String) As Boolean
            Try
                ' This is a prefix match, so any arguments after "<linkrbc(" are accepted here.
                Return S.Trim.ToLower.Replace(" ", "").Replace(" ", "").StartsWith("<linkrbc(")
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function _IsLinkEditorEnd(S As String) As Boolean
            Try
                Return S.Trim.ToLower = "</linkrbc>"
            Catch ex As Exception
                Return False
            End Try
        End Function

        '<u>
        Private Function _IsUnderline(S As String) As Boolean
            Try
                Return S.Trim.ToLower = "<u>"
            Catch ex As Exception
                Return False
            End Try
        End Function

        '</u>
        Private Function _IsUnderlineEnd(S As String) As Boolean
            Try
                Return S.Trim.ToLower = "</u>"
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region


    End Class

#End Region

End Class
End Namespace

' Parses single lines of a bracket-tag markup into image-link records, and tests lines for block,
' linked-image and list tags. Each test trims and lowercases the line, removes the opening tag,
' then looks for the closing tag. The two parsers work the same way: they strip the wrapper tags,
' split a line that starts with "[链接]" on commas, cut fixed-length prefixes from the first two
' fields and pass the whole field array to _GetLinks. An exception gives False or a partly filled
' record, not an error.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Public Class 图形图像
    Partial Public Class 彩色文字图像

        ''' <summary>
        ''' The inner handler swallows errors, so callers get whatever fields were set before the
        ''' failure. Nothing comes only from the outer handler.
        ''' </summary>
        Private Function _GetLinkImg(ByVal S As String) As 图像链接 '获取图像链接
            Try
                Dim Img1 As 图像链接 = New 图像链接
                Try
                    Dim S2 As String = S.Trim.Replace("[列表]", "").Replace("[Table]", "").Replace("[/Table]", "").Replace("[列表]", "")
                    While S2.StartsWith("[列表]") AndAlso Threading.Thread.CurrentThread.ThreadState <> Threading.ThreadState.AbortRequested
                        S2 = S2.Replace(" ", "")
                    End While
                    If S2.ToLower.Contains("[/链接]") Then
                        With Img1
                            If S2.StartsWith("[链接]") Then
                                ' Field 0 gives the image address after its first eight characters
                                ' and field 1 gives the link address. A line with no comma makes
                                ' L(1) throw, so only the image address is set.
                                Dim L As String() = S2.Split(","c)
                                .图像地址 = L(0).Substring(8)
                                .链接地址 = L(1).Trim
                                If .链接地址.ToLower.Contains("[网址]") Then
                                    ' The first seven characters are dropped whenever the tag
                                    ' appears anywhere in the field, not only at its start.
                                    .链接地址 = .链接地址.Substring(7)
                                End If
                                .链接 = _GetLinks(L)
                            Else
                                ' Without the "[链接]" prefix, only the image address is filled.
                                .图像地址 = S2.Substring(8).Trim
                            End If
                        End With
                    End If
                Catch ex As Exception
                End Try
                Return Img1
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        Private Function _IsLinksImg(ByVal S As String) As Boolean '是否为链接图像
            Try
                Return S.ToLower.Trim.Replace("[链接图像]", "").Replace("[Images]", "").Contains("[/链接图像]")
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Any line that holds the closing tag counts, even with other text around it; _Is块End
        ''' requires the line to be exactly that tag.
        ''' </summary>
        Private Function _Is块(ByVal S As String) As Boolean '是否为块
            Try
                Return S.ToLower.Trim.Replace("[块]", "").Replace("[Block]", "").Contains("[/块]")
            Catch ex As Exception
                Return False
            End Try
        End Function
        Private Function _Is块End(ByVal S As String) As Boolean '是否为块结束
            Try
                Return S.ToLower.Trim.Replace("[块]", "").Replace("[Block]", "") = "[/块]"
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' The prefixes here are nine characters long. Only the linked branch also loads the image
        ''' through _GetImg; the other branch sets just the address.
        ''' </summary>
        Private Function _GetLinksImg(ByVal S As String) As 图像链接 '获取所有图像联
            Try
                Dim Img1 As 图像链接 = New 图像链接
                Try
                    Dim S3 As String = S.Trim.Replace("[链接图像]", "").Replace("[Images]", "").Replace("[/Images]", "").Replace("[链接图像]", "")
                    While S3.StartsWith("[链接图像]") AndAlso Threading.Thread.CurrentThread.ThreadState <> Threading.ThreadState.AbortRequested
                        S3 = S3.Replace(" ", "")
                    End While
                    If S3.ToLower.Contains("[/链接图像]") Then
                        With Img1
                            If S3.StartsWith("[链接]") Then
                                Dim L As String() = S3.Split(","c)
                                .图像地址 = L(0).Substring(9)
                                .链接地址 = L(1).Trim
                                If .链接地址.ToLower.Contains("[网址]") Then
                                    .链接地址 = .链接地址.Substring(7)
                                End If
                                .链接 = _GetLinks(L)
                                .图像 = _GetImg(.图像地址)
                            Else
                                .图像地址 = S3.Substring(9).Trim
                            End If
                        End With
                    End If
                Catch ex As Exception
                End Try
                Return Img1
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Returns True whenever the closing list tag appears anywhere in the trimmed line.
        ''' </summary>
        Private Function _IsLineA(ByVal S As String) As Boolean '是否为分割线
            Try
                If S.ToLower.Trim.Replace("[列表]", "").Replace("[Table]", "").Contains("[/列表]") Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
End Class
End Namespace

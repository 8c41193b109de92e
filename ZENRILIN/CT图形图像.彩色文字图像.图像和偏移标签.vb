' Helpers that read text tags for coloured-text images: they test a tag's prefix (picture, X
' offset, Y offset, linked picture), read a width and height after "宽=", and load a named bitmap
' from the assembly's embedded resources. Fields inside a tag are separated by "|=". _GetSImage
' takes the resource name from the tag and passes it to 找到当前项目中的资源 to load the image. Each test
' upper-cases the text and strips spaces before matching, so case and spacing do not matter, and
' any exception gives False or Nothing.
Namespace ZENRILIN
Friend Partial Class CT图形图像
    Partial Public Class 彩色文字图像
        ''' <summary>
        ''' 获取S图片(自制图片表示图片) 获取S图片用到的宽高
        ''' </summary>
        Private Function _GetImageSize(ByVal S As String) As System.Drawing.Size
            Dim Text As String
            Dim W As String
            Dim H As String
            ' Upper-casing and removing spaces makes "宽 = 32 |= 16" parse the same as "宽=32|=16".
            Text = S.Trim().ToUpper().Replace(" ", "")
            If Text.Contains("宽=") Then
                Text = Text.Substring(Text.IndexOf("宽=") + 2)
                ' W is the text between "宽=" and the first "|=". H is the text after it, cut at
                ' the next "|=" if there is one. For example, "宽=32|=16|=x" gives a size of 32 by
                ' 16.
                If Text.Contains("|=") Then
                    '获取宽
                    W = Text.Substring(0, Text.IndexOf("|="))
                    '获取高
                    H = Text.Substring(Text.IndexOf("|=") + 2)
                    If H.Contains("|=") Then
                        H = H.Substring(0, H.IndexOf("|="))
                    End If
                    ' If either part is not numeric, the result is (0,0). For example,
                    ' "宽=32|=高=16" gives H = "高=16" and so returns (0,0).
                    If IsNumeric(W) Then
                        If IsNumeric(H) Then
                            Return New System.Drawing.Size(CInt(W), CInt(H))
                        End If
                    End If
                    Return New System.Drawing.Size(0, 0)
                Else
                    Return New System.Drawing.Size(0, 0)
                End If
            Else
                Return New System.Drawing.Size(0, 0)
            End If
        End Function

        Private Function _GetSImage(ByVal S As String) As System.Drawing.Bitmap
            Try
                Dim Text As String
                Text = S.ToUpper().Replace(" ", "")
                If Text.Contains("C彩色文字图片") Then
                    ' The seven characters skipped are the "C彩色文字图片" prefix. They are taken from
                    ' the original S, so the prefix must come first with no spaces before or
                    ' inside it.
                    Text = S.Substring(7)
                    If Text.Contains("|=") Then
                        ' The resource name ends at the first "|=". Anything after it, such as the
                        ' size fields, is left out.
                        Text = Text.Substring(0, Text.IndexOf("|="))
                    End If
                    _GetSImage = 找到当前项目中的资源(Text)
                Else
                    _GetSImage = Nothing
                End If
            Catch ex As Exception
                _GetSImage = Nothing
            End Try
        End Function

        Private Function 找到当前项目中的资源(ByVal 资源名称 As String) As System.Drawing.Bitmap
            Try
                Dim MyAssembly As System.Reflection.Assembly
                MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()
                ' The ".图片.png." resource path is tried first. If it is not found, the ".图片." path
                ' is tried. The result is Nothing if neither exists or the bitmap cannot be built.
                Dim MyStream As System.IO.Stream = MyAssembly.GetManifestResourceStream(String.Format("{0}.图片.png.{1}", MyAssembly.GetName().Name, 资源名称))
                If MyStream Is Nothing Then
                    MyStream = MyAssembly.GetManifestResourceStream(String.Format("{0}.图片.{1}", MyAssembly.GetName().Name, 资源名称))
                End If

                If MyStream IsNot Nothing Then
                    找到当前项目中的资源 = New System.Drawing.Bitmap(MyStream)
                Else
                    找到当前项目中的资源 = Nothing
                End If
            Catch ex As Exception
                找到当前项目中的资源 = Nothing
            End Try

        End Function

        Private Function _IsSImage(ByVal S As String) As Boolean
            Try
                ' Case and spaces are ignored. A null S throws inside the Try and gives False.
                If S.ToUpper().Trim().Replace(" ", "").Replace(" ", "").StartsWith("C彩色文字图片") Then
                    _IsSImage = True
                Else
                    _IsSImage = False
                End If
            Catch ex As Exception
                _IsSImage = False
            End Try
        End Function

        Private Function _IsOffsetX(ByVal S As String) As Boolean
            Try
                If S.ToUpper().Trim().Replace(" ", "").Replace(" ", "").StartsWith("X偏移") Then
                    _IsOffsetX = True
                Else
                    _IsOffsetX = False
                End If
                Exit Function
            Catch ex As Exception
                _IsOffsetX = False
            End Try
        End Function

        Private Function _IsOffsetY(ByVal S As String) As Boolean
            Try
                If S.ToUpper().Trim().Replace(" ", "").Replace(" ", "").StartsWith("Y偏移") Then
                    _IsOffsetY = True
                Else
                    _IsOffsetY = False
                End If
            Catch ex As Exception
                _IsOffsetY = False
            End Try
        End Function

        ''' <summary>
        ''' Same prefix test as the others, but for linked-picture tags.
        ''' </summary>
        Private Function _IsLinkImg(ByVal S As String) As Boolean
            Try
                Dim Text As String
                Text = S.ToUpper().Trim().Replace(" ", "").Replace(" ", "")
                _IsLinkImg = Text.StartsWith("C联接图片")
            Catch ex As Exception
                _IsLinkImg = False
            End Try
        End Function
    End Class
End Class
End Namespace

' Helpers for the colored text image class that recognize markup-like tags by prefix and pull data
' out of them. Tests for img, gif, offset_ and linkimg} tags decide how a string is treated,
' _GetImageSize reads a width/height pair, and _GetSImage turns a gif tag into a bitmap looked up
' in the resources of the host control's assembly. The predicates and loaders catch exceptions and
' return False or Nothing instead of throwing.
Namespace ZENRILIN
    Partial Public Class 图形图像
        Partial Public Class 彩色文字图像
            ''' <summary>
            ''' Host control whose type supplies the namespace and assembly for resource lookup;
            ''' while it is Nothing, LoadResBitmap returns Nothing.
            ''' </summary>
            Friend 宿主 As Windows.Forms.Control
            ''' <summary>
            ''' Compares after trimming, lowercasing and dropping spaces, so a leading "&lt; IMG"
            ''' still matches; a Nothing string raises inside the Try and yields False.
            ''' </summary>
            Private Function _IsImage(ByVal S As String) As Boolean
                Try
                    If Not S.Trim().ToLower().Replace(" ", "").Replace(" ", "").StartsWith("<img") Then
                        Return False
                    Else
                        Return True
                    End If
                Catch ex As Exception
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' Width text runs from the character after "width" to the first "&gt;", and height
            ''' text from there to the next "&gt;". Both must pass IsNumeric or the result is a zero
            ''' size. A string without "width=" or without any "&gt;" also gives zero.
            ''' </summary>
            Private Function _GetImageSize(ByVal S As String) As Size
                Dim Str1 As String
                Dim iWidth As String = ""
                Dim iHeight As String = ""
                Str1 = S.ToLower().Trim().Replace(" ", "")
                If Str1.Contains("width=") Then
                    Str1 = Str1.Substring(Str1.IndexOf("width=") + 5)
                    If Str1.Contains(">") Then
                        iWidth = Str1.Substring(0, Str1.IndexOf(">"))
                        iHeight = Str1.Substring(Str1.IndexOf(">") + 1)
                        If iHeight.Contains(">") Then
                            iHeight = iHeight.Substring(0, iHeight.IndexOf(">"))
                        End If
                        If IsNumeric(iWidth) AndAlso IsNumeric(iHeight) Then
                            Return New Size(CInt(iWidth), CInt(iHeight))
                        Else
                            Return New Size(0, 0)
                        End If
                    Else
                        Return New Size(0, 0)
                    End If
                Else
                    Return New Size(0, 0)
                End If
            End Function

            ''' <summary>
            ''' Returns Nothing unless the space-stripped string contains "&lt;gif "; an exception
            ''' from a short string is caught the same way.
            ''' </summary>
            Private Function _GetSImage(ByVal S As String) As Bitmap
                Dim Str1 As String
                Try
                    Str1 = S.Trim().Replace(" ", "")
                    If Str1.Contains("<gif ") Then
                        ' Drops the first five characters of the untrimmed S, the length of "<gif
                        ' ", so "<gif logo>" becomes "logo>" and then "logo" below.
                        Str1 = S.Substring(5)
                    Else
                        Return Nothing
                    End If
                    If Str1.Contains(">") Then
                        Str1 = Str1.Substring(0, Str1.IndexOf(">"))
                    End If
                    Return LoadResBitmap(Str1)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Function

            '加载资源图像
            Private Function LoadResBitmap(ByVal ObjectName As String) As Drawing.Bitmap
                Dim rf As System.ComponentModel.ComponentResourceManager
                Dim obj As System.Type
                Dim tempBitmap As Drawing.Bitmap
                Try
                    If 宿主 Is Nothing Then
                        Return Nothing
                    Else
                        obj = 宿主.GetType() '获取对象
                        rf = New  _
                            System.ComponentModel.ComponentResourceManager(obj)
                        tempBitmap = CType(New  _
                            System.Resources.ResourceManager(".[Resources]" & _
                            obj.Namespace, obj.Assembly). _
                            [GetObject](ObjectName), Bitmap)
                        Return tempBitmap
                    End If
                Catch ex As Exception
                    Return Nothing
                End Try
            End Function

            Private Function _IsSImage(ByVal S As String) As Boolean
                Try
                    If Not S.Trim().ToLower().Replace(" ", "").Replace(" ", "").StartsWith("<gif ") Then
                        Return False
                    Else
                        Return True
                    End If
                Catch ex As Exception
                    Return False
                End Try
            End Function
            Private Function _IsOffsetX(ByVal S As String) As Boolean
                Try
                    If Not S.Trim().ToLower().Replace(" ", "").Replace(" ", "").StartsWith("<offset_") Then
                        Return False
                    Else
                        Return True
                    End If
                Catch ex As Exception
                    Return False
                End Try
            End Function
            ''' <summary>
            ''' Matches only when the brace directly follows "linkimg" once spaces are removed.
            ''' </summary>
            Private Function _IsLinkImg(ByVal S As String) As Boolean
                Try
                    Return S.Trim().ToLower().Replace(" ", "").Replace(" ", "").StartsWith("<linkimg}")
                Catch ex As Exception
                    Return False
                End Try
            End Function
        End Class
    End Class
End Namespace

' Parses the colored-text image's styled text into a list of StringItem entries by splitting it on
' block-start markers and closing parentheses. It also reads a block's color, a keyed value, and
' whether a block is a bitmap image. LoadStrings fills _items and calls _IsImage for each block.
' Every method swallows exceptions, so malformed text gives partial results or empty values
' instead of errors.
Imports ZENRILIN.神扩展.神扩展

Namespace ZENRILIN
    Partial Friend Class CT图形图像

        Partial Public Class 彩色文字图像

            Friend _底部Y坐标 As Integer
            Private _Text As String
            ''' <summary>
            ''' LoadStrings clears this list before filling it, so the list must already exist
            ''' before that call.
            ''' </summary>
            Private _items As List(Of StringItem)

            Private Sub LoadStrings()
                If _Text Is Nothing Then Return
                _items.Clear()
                _底部Y坐标 = 0
                Try
                    ' Prepends a block holding the current text color as A,R,G,B so text before
                    ' the first marker is still colored. The result is stored back into _Text, so
                    ' each call adds another prefix.
                    _Text = "[颜色块开始]" & 文字颜色.A & "," & 文字颜色.R & "," & 文字颜色.G & "," & 文字颜色.B & ")" & _Text.Replace("[替换前]", "[替换后]")
                    Dim r As String = "", o As String = ""
                    Dim n, e, p, i As Integer
                    ' n is the marker position, e the closing parenthesis after it, p the next
                    ' parenthesis and i the following marker. All start at zero, and the loop
                    ' stops once n or e goes negative.
                    Do While n > -1
                        If e <= -1 Then Exit Do
                        Try
                            r = ""
                            o = ""
                            n = _Text.IndexOf("[块开始]", e)
                            If n > -1 Then
                                e = _Text.IndexOf(")", n)
                                ' A block without a closing parenthesis ends parsing; its piece is
                                ' added after the loop.
                                If e <= -1 Then
                                    r = _Text.Substring(n + 1)
                                    Exit Do
                                End If
                                r = _Text.Substring(n + 1, e - n - 1)
                            End If
                            p = _Text.IndexOf(")", e)
                            If p > -1 Then
                                i = _Text.IndexOf("[块开始]", p)
                                If i <= -1 Then
                                    o = _Text.Substring(p + 1)
                                    Exit Do
                                End If
                                o = _Text.Substring(p + 1, i - p - 1)
                            End If
                        Catch ex As Exception
                        End Try
                        ' Non-image blocks keep their header inside the content with an empty
                        ' first field, while image blocks store header and content separately.
                        If Not _IsImage(r) Then
                            _items.Add(New StringItem("", "[块开始]" & r & ")" & o))
                        Else
                            _items.Add(New StringItem(r, o))
                        End If
                    Loop
                    ' Adds the piece left over when an early Exit Do skips the add inside the
                    ' loop.
                    _items.Add(New StringItem(r, o))
                Catch ex As Exception
                End Try
            End Sub

            Public Sub 提取所有块样式(S As String)
                Try
                    ' Null input does nothing, each extracted piece is passed to BuildBlocks in
                    ' turn, and any exception is swallowed.
                    If S Is Nothing Then Return
                    遍历(Of String)(DirectCast(提取所有中间文本(S.Replace("扩展属性块(", "[块分隔]"), "扩展属性块(", ")", "", False), ICollection(Of String)), AddressOf BuildBlocks)
                Catch ex As Exception

                End Try
            End Sub

            Private Function 提取块颜色(S As String) As Drawing.Color
                Try
                    ' An all-digit string is not treated as a color.
                    If 是纯数字(S, True) Then
                        提取块颜色 = Drawing.Color.Empty
                        Exit Function
                    End If
                    ' Only two or three commas qualify. For example, "255,0,0" gives dp 2 and an
                    ' opaque RGB color, while "128,255,0,0" gives dp 3 with 128 as alpha. Other
                    ' text leaves the default, empty color.
                    If {2, 3}.Contains(统计出现次数(",", S, True)) Then
                        If 分割(S, {","}).All(Function(v) 是纯数字(v.Trim())) Then
                            Dim Col As New ColorParts()
                            Dim 值 As String() = 分割(S, ",", True)
                            Col._values = New List(Of Integer)
                            遍历(Of String)(DirectCast(值, ICollection(Of String)), AddressOf Col.AddValue)
                            遍历(Of Integer)(DirectCast(Col._values, ICollection(Of Integer)), AddressOf ChannelValue.Instance.ClampChannel)
                            Dim 颜色 As Drawing.Color = Drawing.Color.Empty
                            Dim dp As Integer = 值.Length - 1
                            If dp = 2 Then
                                颜色 = Drawing.Color.FromArgb(Col._values(0), Col._values(1), Col._values(2))
                            ElseIf dp = 3 Then
                                颜色 = Drawing.Color.FromArgb(Col._values(0), Col._values(1), Col._values(2), Col._values(3))
                            End If
                            提取块颜色 = 颜色
                        End If
                    End If
                Catch ex As Exception
                    提取块颜色 = Drawing.Color.Empty
                End Try
            End Function

            Private Function 提取值(ByVal S As String, ByVal Key As String) As String
                Try
                    ' Returns Nothing when the ·Key tag is absent; otherwise returns the trimmed
                    ' text between that tag and the colon.
                    If Not 包含(S, "·" & Key, True) Then Return Nothing
                    提取值 = Trim(S.提取中间文本("·" & Key, ":", "", False))
                Catch ex As Exception
                    提取值 = Nothing
                End Try
            End Function

            Private Function _IsImage(S As String) As Boolean
                Try
                    ' Matching ignores case, surrounding spaces and colons.
                    If Trim(LCase(S)).Replace(":", "").Replace(":", "").Contains("[点阵图像]") Then Return True Else Return False
                Catch ex As Exception
                    Return False
                End Try
            End Function

        End Class
    End Class
End Namespace

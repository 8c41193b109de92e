' Splits a tagged string into colored text segments and tracks the size they need. LoadStrings
' prefixes _Text with the foreground color and cuts it at each "<c=...>" tag into StringItem
' entries in _items. GetCenterStringFromStartToEnd then reads plain text onward from one entry.
' 提取块颜色 parses a tag body into a Color, and the size setters grow _TmpSz. Errors are swallowed,
' leaving empty or partial results.
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Public Class 图形图像
    Partial Public Class 彩色文字图像

#Region "彩色文字图像 私有成员"
        Private _Text As String
        Private _SizeWidth As Integer
        Private _SizeHeight As Integer
        Private _TmpSz As Size 'TextImage转换为Image时用于处理实时图片大小
        ''' <summary>
        ''' Set by SizeWidth only; nothing here clears it.
        ''' </summary>
        Private _有换行 As Boolean

        ''' <summary>
        ''' Locates Current by Equals, then joins Kd7i95il9K characters from it and the following
        ''' items, stopping at the first "&lt;" or "&gt;" (LoadStrings turns "&lt;/c&gt;" into
        ''' "&lt;"). Returns "" when Current is absent.
        ''' </summary>
        Private Function GetCenterStringFromStartToEnd(Current As StringItem) As String
            Dim l As New List(Of String)
            Dim StartPos As Integer = -1
            Dim isE As Boolean
            Dim LA As Integer
            For LA = 0 To _items.Count - 1 Step 1
                Dim tmp As StringItem = _items(LA)
                If tmp.Equals(Current) Then StartPos = LA : Exit For
            Next
            If StartPos <> -1 Then
                isE = False
                Dim EndPos As Integer = _items.Count - 1
                Dim Padlen As Integer
                Dim Pad As String
                For PadY As Integer = StartPos To EndPos
                    If isE Then Exit For
                    Padlen = _items(PadY).Kd7i95il9K.Length - 1
                    For i As Integer = 0 To Padlen
                        Pad = _items(PadY).Kd7i95il9K.Substring(i, 1)
                        If Pad = "<" OrElse Pad = ">" Then
                            isE = True
                            Exit For
                        End If
                        l.Add(Pad)
                    Next
                Next
                GetCenterStringFromStartToEnd = String.Join("", l.ToArray())
            Else
                GetCenterStringFromStartToEnd = ""
            End If
        End Function

        Private Sub LoadStrings()
            Dim strB As Integer
            Dim strE As Integer
            Dim strG As Integer
            Dim strI As Integer
            Dim sB As String
            Dim sBC As String
            If _Text Is Nothing Then Return
            _items.Clear()
            ' The prefix gives the text before the first tag the foreground color.
            Try
                '加载block
                _Text = "<c=" & Me.前景颜色.R & "," & Me.前景颜色.G & "," & Me.前景颜色.B & ">" & _Text.Replace("</c>", "<")
                sB = ""
                sBC = ""
                ' For foreground 0,0,0 and "ab<c=255,0,0>cd", the text becomes
                ' "<c=0,0,0>ab<c=255,0,0>cd". The first pass yields sB "c=0,0,0" and sBC "ab". The
                ' second finds no later tag and exits, holding "c=255,0,0" and "cd".
                Do While strB > -1 AndAlso strE > -1
                    Try
                        sB = ""
                        sBC = ""
                        strB = _Text.IndexOf("<c=", strE)
                        If strB > -1 Then
                            strE = _Text.IndexOf(">", strB)
                            If strE > -1 Then
                                sB = _Text.Substring(strB + 1, strE - strB - 1)
                            Else
                                sB = _Text.Substring(strB + 1)
                                Exit Do
                            End If
                        End If
                        strG = _Text.IndexOf(">", strE)
                        If strG > -1 Then
                            strI = _Text.IndexOf("<c=", strG)
                            If strI > -1 Then
                                sBC = _Text.Substring(strG + 1, strI - strG - 1)
                            Else
                                sBC = _Text.Substring(strG + 1)
                                Exit Do
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ' Rejected tags are kept as literal "<...>" text with an empty style.
                    If 是颜色块(sB) Then
                        _items.Add(New StringItem(sB, sBC))
                    Else
                        _items.Add(New StringItem("", "<" & sB & ">" & sBC))
                    End If
                Loop
                ' Both Exit Do paths leave the last segment unadded, so it is appended here.
                _items.Add(New StringItem(sB, sBC))
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' Each "&lt;c=...&gt;" body in S goes to ParseText in turn.
        ''' </summary>
        Public Sub 提取所有块样式(S As String)
            Try
                If S Is Nothing Then Return
                CType(S.取中间文本集合("<c=", ">", "", False), ICollection(Of String)).遍历(AddressOf ParseText)
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' "255,0,0" gives R,G,B. "128,255,0,0" puts alpha first. Anything else, including numbers
        ''' outside 0..255, returns Color.Empty.
        ''' </summary>
        Private Function 提取块颜色(S As String) As Color
            Try
                If S.为空(True) Then
                    提取块颜色 = Color.Empty
                    Exit Function
                End If
                If S.出现次数(",", True).介于(2, 3, True) Then
                    If S.拆分(",").全是数字(False) Then
                        Dim parts As String() = S.分割(",", True)
                        Dim ll As New List(Of Integer)
                        parts.遍历(Sub(sk As String) ll.Add(Val(sk)))
                        Dim c As Color = Color.Empty
                        Select Case parts.Length - 1
                            Case 2
                                c = Color.FromArgb(ll(0), ll(1), ll(2))
                            Case 3
                                c = Color.FromArgb(ll(0), ll(1), ll(2), ll(3))
                        End Select
                        提取块颜色 = c
                    End If
                End If
            Catch ex As Exception
                提取块颜色 = Color.Empty
            End Try
        End Function

        ''' <summary>
        ''' 获取S中的Key的值
        ''' </summary>
        Private Function 提取值(S As String, Key As String) As String
            ' Gives the trimmed text after "<Key" up to the next "<", else Nothing.
            Try
                If S.包含("<" & Key, True) Then
                    提取值 = Trim(S.取中间文本("<" & Key, "<", "", False))
                Else
                    提取值 = Nothing
                End If
            Catch ex As Exception
                提取值 = Nothing
            End Try
        End Function

        ''' <summary>
        ''' A zero width after a nonzero height flags _有换行. _TmpSz.Width only ever grows.
        ''' </summary>
        Private Property SizeWidth As Integer
            Get
                Return _SizeWidth
            End Get
            Set(value As Integer)
                If _SizeHeight <> 0 Then
                    If value = 0 Then
                        _有换行 = True
                    End If
                End If
                _SizeWidth = value
                If _TmpSz.Width < _SizeWidth Then
                    _TmpSz.Width = _SizeWidth
                End If
            End Set
        End Property

        ''' <summary>
        ''' _TmpSz.Height likewise only grows.
        ''' </summary>
        Private Property SizeHeight As Integer
            Get
                Return _SizeHeight
            End Get
            Set(value As Integer)
                _SizeHeight = value
                If _TmpSz.Height < _SizeHeight Then
                    _TmpSz.Height = _SizeHeight
                End If
            End Set
        End Property
#End Region
    End Class
End Class
End Namespace

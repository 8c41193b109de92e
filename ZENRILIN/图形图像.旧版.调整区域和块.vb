' Measures per-character rectangles for an adjustable value's prefix, reads a colour and a width
' out of link codes, and registers parsed text blocks for the coloured text image. GetChValueRects
' lays characters out left to right, using the shared _OffSet and _NextLine to decide where lines
' wrap and where to stop. GetLineAColor and getLineAWidth fall back to Color.Empty and 1 on
' malformed input. ParseText keeps block names unique in 块列表 and hooks the Update event of each
' block it adds.
Imports System.Drawing
Imports System.Drawing.Text
Imports ZENRILIN.ConstGraph
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Public Class 图形图像
    ''' <summary>
    ''' 彩色文字对象
    ''' </summary>
    Partial Public Class 彩色文字图像
        ''' <summary>
        ''' 数据块列表式可写文本对象集合
        ''' </summary>
        Public ReadOnly 块列表 As List(Of 文本块)
#Region "移入自223平台端"
        ''' <summary>
        ''' When True, GetChValueRects wraps to a new line once the next character would pass the
        ''' right edge of 文本区域.
        ''' </summary>
        Private _NextLine As Boolean
        ''' <summary>
        ''' 画布开始绘制时的起绘坐标(左上角)
        ''' </summary>
        Private _OffSet As Point

        ''' <summary>
        ''' Rebuilds Lk.Bounds with one rectangle per prefix entry, padded by 2 pixels on each side;
        ''' entries after a vertical overflow get no rectangle, and any exception leaves Bounds
        ''' partly filled.
        ''' </summary>
        Private Sub GetChValueRects(G As Graphics, Lk As 数值调整, X As Integer, Y As Integer)
            Try
                Lk.Bounds.Clear()
                Dim Tp As Integer = X
                Dim Hy As Integer = Y
                Using St As New StringFormat
                    St.Alignment = StringAlignment.Near
                    St.LineAlignment = StringAlignment.Near
                    St.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                    St.SetMeasurableCharacterRanges({New CharacterRange(0, 1)})
                    Dim Os As Size, Rs As Region(), Rc As RectangleF, FSZ As SizeF
                    For Index As Integer = 0 To Lk.Prefix.Count - 1
                        Rs = G.MeasureCharacterRanges(CStr(Lk.Prefix(Index)), Me.字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), St)
                        ' An empty entry that is not at the left edge starts a new line, advanced
                        ' by the height of the last measured character, and gets no rectangle of
                        ' its own.
                        If CStr(Lk.Prefix(Index)) = "" AndAlso Tp <> _OffSet.X Then
                            For Each R As Region In Rs
                                R.Dispose()
                            Next
                            Hy += Os.Height + Me.间距行 + 2
                            Tp = _OffSet.X + 2
                            Continue For
                        End If
                        Rc = Rs(0).GetBounds(G)
                        For Each R As Region In Rs
                            R.Dispose()
                        Next
                        FSZ = Rc.Size
                        Os = FSZ.ToSize()
                        '该行的所有字符的区域
                        Dim Rt As New Rectangle(Tp - 2, Hy - 2, Os.Width + 4 + If(Index < Lk.Prefix.Count - 1, Me.间距宽, 0), Os.Height + 4)
                        Lk.Bounds.Add(Rt)
                        '宽度超过画布宽度时要手动换行
                        If Tp + Os.Width * 2 + Me.间距宽 >= Me.文本区域.Width - 1 - Me.间距宽 + _OffSet.X AndAlso Me._NextLine Then
                            Hy += Os.Height + Me.间距行 + 2
                            Tp = _OffSet.X
                            If Hy >= Me.文本区域.Height + _OffSet.Y Then Exit For
                        Else
                            Tp += Os.Width + Me.间距宽
                        End If
                    Next
                End Using
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Needs the link marker and at least three comma-separated parts; the text after the first
        ''' six characters must start with three numbers, read as red, green and blue, for example
        ''' "12,34,56".
        ''' </summary>
        Private Function GetLineAColor(Code As String) As Color
            Try
                If Not Code.Contains(ConstGraph.链接标记) Then Return Color.Empty
                If Code.Split({","c}).Length < 3 Then Return Color.Empty
                Dim St = Code.Substring(6).Split({","c})
                For Index As Integer = 0 To 2
                    If Not IsNumeric(St(Index)) Then Return Color.Empty
                Next
                ' A component outside 0 to 255 makes FromArgb throw, which the handler turns into
                ' Color.Empty.
                Return Color.FromArgb(255, CInt(St(0)), CInt(St(1)), CInt(St(2)))
            Catch ex As Exception
                Return Color.Empty
            End Try
        End Function

        Private Function getLineAWidth(Code As String) As Integer
            Dim Sign As Integer
            Try
                ' Tags and the link marker are removed first, so only the spacing or width marker
                ' and its number should remain.
                Dim Si = RemoveTags(Code).Trim().Replace(ConstGraph.链接标记, "")
                Dim St As String, Index As Integer
                If Not Si.Contains(ConstGraph.间距标记) AndAlso Not Si.Contains(ConstGraph.图宽标记) Then
                    Sign = 1
                    Return Sign
                End If
                Index = Si.IndexOf(ConstGraph.间距标记)
                St = ""
                ' The spacing marker wins when both markers are present.
                If Index <> -1 Then
                    St = Si.Substring(Index + 3)
                Else
                    Index = Si.IndexOf(ConstGraph.图宽标记)
                    If Index = -1 Then
                        Sign = 1
                        Return Sign
                    End If
                    St = Si.Substring(Index + 7)
                End If
                ' Non-numeric text after the marker gives the default width of 1.
                If IsNumeric(St) Then
                    Sign = CInt(St)
                Else
                    Sign = 1
                End If
            Catch ex As Exception
                Sign = 1
            End Try
            Return Sign
        End Function
#End Region

        ''' <summary>
        ''' Exceptions are swallowed, so a bad code string simply adds nothing.
        ''' </summary>
        Private Sub ParseText(ByVal x As String)
            Try
                Dim Code As String = "" & x
                Dim Block As New 文本块
                Dim Matcher As New BlockMatcher
                Matcher.Target = Block
                Dim Value As String = Me.取属性值(Code, "")
                Matcher.Target.可见 = String.IsNullOrEmpty(Value) OrElse Value.ToLower() = ""
                Value = Me.取属性值(Code, "")
                Matcher.Target.DisplayText = Value
                If 为空(Matcher.Target.名称, True) Then Exit Sub
                Dim Found As 文本块 = 第一个(块列表, AddressOf Matcher.IsSameName)
                ' A duplicate name keeps the existing block in the list, and the new block only
                ' copies its visibility before being dropped.
                If Not 不存在(Found) Then
                    Matcher.Target.可见 = Found.可见
                    Exit Sub
                End If
                添加(块列表, Block, False)
                AddHandler Block.Update, AddressOf _文本块可见性更改
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Class
End Namespace

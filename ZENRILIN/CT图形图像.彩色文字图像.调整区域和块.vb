' Computes the layout and parses the small style codes for a colored text image. GetChValueRects
' walks the prefix entries of an adjustment item and measures each one with the image font. It
' records one padded hit rectangle per entry and wraps to new lines at the canvas edge.
' GetLineAColor and getLineAWidth read a color and a width from a code string, falling back to
' Color.Empty or 1 on bad input. BuildBlocks registers a text block once per name; a repeated name
' only takes the stored block's visibility.
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZENRILIN.神扩展

Namespace ZENRILIN
Partial Friend Class CT图形图像
    Partial Public Class 彩色文字图像

        ''' <summary>
        ''' Bounds is cleared first, so it ends up with one rectangle per measured entry, in order.
        ''' Any exception is swallowed, which leaves the rectangles added before the failure.
        ''' </summary>
        Private Sub GetChValueRects(ByVal G As Graphics, ByVal Lk As 数值调整, ByVal X As Integer, ByVal Y As Integer)
            Try
                Lk.Bounds.Clear()
                Dim i = X
                Dim j = Y
                Using sf As New StringFormat
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Near
                    sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                    ' Only character range (0, 1) is measured, so each entry's width is the width
                    ' of its first character.
                    sf.SetMeasurableCharacterRanges({New CharacterRange(0, 1)})
                    Dim SS As Size
                    For m As Integer = 0 To Lk.Prefix.Count - 1 Step 1
                        Dim Rcs() As Region = G.MeasureCharacterRanges(Lk.Prefix(m), Me.字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), sf)
                        ' An empty entry moves to a new line unless the layout is already at the
                        ' line start, and it adds no rectangle. It uses the previous entry's
                        ' height, which is zero if it comes first.
                        If CStr(Lk.Prefix(m)) = "" AndAlso i <> Me._OffSet.X Then
                            j = j + SS.Height + Me.字符行距 + 2
                            i = Me._OffSet.X + 2
                            Continue For
                        End If
                        Dim Rc As RectangleF = Rcs(0).GetBounds(G) '字符串像素范围实际值
                        SS = Rc.Size.ToSize
                        ' Each rectangle is padded 2 px on every side. For example, a 10x14 glyph
                        ' at (20,5) gives (18,3,14,18), and 字符间距 is added to the width of every
                        ' entry except the last.
                        Dim x_ = i - 2 '获取像素范围
                        Dim y_ = j - 2
                        Dim w_ = SS.Width + 4
                        If m >= Lk.Prefix.Count - 1 Then w_ = w_ + 0 Else w_ = w_ + Me.字符间距
                        Dim h_ = SS.Height + 4
                        Lk.Bounds.Add(New Rectangle(x_, y_, w_, h_))
                        ' The wrap test leaves room for about one more glyph. When _NextLine is
                        ' false, every entry stays on one line. Layout stops once j reaches the
                        ' canvas height plus the Y offset.
                        If i + SS.Width * 2 + Me.字符间距 < Me.画布尺寸.Width - 1 - Me.字符间距 + Me._OffSet.X OrElse Not Me._NextLine Then
                            i = i + SS.Width + Me.字符间距
                        Else
                            j = j + SS.Height + Me.字符行距 + 2
                            i = Me._OffSet.X
                            If j >= Me.画布尺寸.Height + Me._OffSet.Y Then Exit For
                        End If
                    Next
                End Using
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Mid(Code, 6) skips the first five characters, which matches "ARGB(" only when the code
        ''' starts with it. For "ARGB(128,10,20,30)" the four values set o to 1, so alpha is skipped
        ''' and the result is (255,10,20,30).
        ''' </summary>
        Private Function GetLineAColor(ByVal Code As String) As Color
            Try
                If Code.Contains("ARGB(") Then
                    If Code.Split(","c).Length >= 3 Then
                        Dim t As String = Mid(Code, 6)
                        If t.Contains(")") Then t = t.Substring(0, t.IndexOf(")"))
                        Dim s = t.Split(","c)
                        Dim o As Integer = If(s.Length >= 4, 1, 0)
                        For i As Integer = 0 To 2 Step 1
                            If Not IsNumeric(s(i + o)) Then Return Color.Empty
                        Next
                        Return Color.FromArgb(255, Convert.ToInt32(s(o)), Convert.ToInt32(s(o + 1)), Convert.ToInt32(s(o + 2)))
                    End If
                    Return Color.Empty
                Else
                    Return Color.Empty
                End If
            Catch ex As Exception
            End Try
            Return Color.Empty
        End Function
        ''' <summary>
        ''' IndexOf is zero-based and Mid is one-based, so Mid(data, p + 3) starts just after "w=".
        ''' For "w=3" that is "3", which returns 3. A value such as "3.5" passes IsNumeric but makes
        ''' Convert.ToInt32 throw, so the result is 1.
        ''' </summary>
        Private Function getLineAWidth(ByVal Code As String) As Integer
            Try
                Dim data As String = Replace(LCase(Trim(Code)), "", "")
                If Not data.Contains("w=") AndAlso Not data.Contains("") Then Return 1
                Dim p As Integer = data.IndexOf("w=")
                Dim r As String = ""
                If p = -1 Then
                    p = data.IndexOf("")
                    If p = -1 Then Return 1
                    r = Mid(data, p + 7)
                Else
                    r = Mid(data, p + 3)
                End If
                If Not IsNumeric(r) Then Return 1
                Return Convert.ToInt32(r)
            Catch ex As Exception
            End Try
            Return 1
        End Function
        ''' <summary>
        ''' A block without a name is dropped. The first block with a given name is added and its
        ''' Update event is wired to _文本块可见性更改. A later block with the same name is never added and
        ''' only copies the stored visibility.
        ''' </summary>
        Private Sub BuildBlocks(ByVal x As String)
            Try
                Dim b As String = "" & x
                Dim e As New 文本块
                With e
                    Dim i As String = 提取值(b, "")
                    .可见 = String.IsNullOrEmpty(i) OrElse i.ToLower = ""
                    i = 提取值(b, "")
                    ._name = i
                    If String.IsNullOrWhiteSpace(.名称) Then Exit Sub
                    Dim k As 文本块 = 块列表.第一个(Function(z) z.名称 = .名称)
                    If k.不存在 Then
                        块列表.添加(e, False)
                        AddHandler e.Update, AddressOf _文本块可见性更改
                    Else
                        .可见 = k.可见
                    End If
                End With
            Catch ex As Exception
            End Try
        End Sub

    End Class
End Class
End Namespace

' Per-character hit rectangles are computed for link text so that clicks can be matched to links.
' Each character is laid out with the same font, character spacing, line spacing, canvas size and
' offset as the renderer. Both methods clear the target list, then measure each character and
' store a padded rectangle for it. They mark the link when 链接传入坐标 falls inside any of those
' rectangles. The point and the offset must be set before either method runs.
Imports System.Reflection.Emit

Namespace ZENRILIN
Partial Class CT图形图像
    Partial Public Class 彩色文字图像
        ''' <summary>
        ''' When set, text that reaches the right edge wraps to a new line. Otherwise it keeps
        ''' running past the edge.
        ''' </summary>
        Private _NextLine As Boolean
        ''' <summary>
        ''' This is the layout origin. Wrapped lines restart at its X, and its Y shifts the bottom
        ''' limit.
        ''' </summary>
        Private _OffSet As Point
        ''' <summary>
        ''' This point is tested against every character rectangle. Setting it to a point outside
        ''' all rectangles leaves the link flags untouched.
        ''' </summary>
        Friend 链接传入坐标 As Point
        Private Sub GetLinkRects(G As Graphics, Lk As 链接, Source As String, X As Integer, Y As Integer)
            Try
                ' The list is cleared first so it holds only this pass. An exception ends the pass
                ' silently and keeps the rectangles added so far.
                Lk.Regions.Clear()
                Dim charSize As Size, lastString As Integer = Source.Length - 1, startX As Integer = X, startY As Integer = Y, rect As Rectangle
                Using SF As New StringFormat()
                    Dim Regions As Region(), BBox As RectangleF
                    SF.Alignment = StringAlignment.Near
                    SF.LineAlignment = StringAlignment.Near
                    SF.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                    SF.SetMeasurableCharacterRanges({New CharacterRange(0, 1)})

                    For i As Integer = 0 To lastString
                        ' The single character is measured in an unbounded rectangle so that no
                        ' clipping shrinks its size.
                        Regions = G.MeasureCharacterRanges(Source(i).ToString, Me.字体, New RectangleF(0, 0, Int32.MaxValue, Int32.MaxValue), SF)
                        If Source(i).ToString = "" AndAlso startX <> _OffSet.X Then
                            startY += charSize.Height + Me.字符行距 + 2
                            startX = _OffSet.X + 2
                            Continue For
                        End If
                        BBox = Regions(0).GetBounds(G)
                        charSize = BBox.Size.ToSize()
                        '计算矩形框
                        rect = New Rectangle(startX - 2, startY - 2, charSize.Width + 4 + If(i < Source.Length - 1, Me.字符间距, 0), charSize.Height + 4)
                        Lk.Regions.Add(rect)
                        If rect.Contains(链接传入坐标) Then
                            Lk.Locked = True
                        End If
                        ' This wraps unless two more character widths still fit. With width 200,
                        ' offset 0, spacing 2 and a 10-wide character, startX 170 advances to 182
                        ' because 192 < 197. At 182 the sum is 204, so the text wraps.
                        If startX + charSize.Width * 2 + Me.字符间距 < Me.画布尺寸.Width - 1 - Me.字符间距 + _OffSet.X Then
                            startX += charSize.Width + Me.字符间距
                        ElseIf _NextLine Then
                            startY += charSize.Height + Me.字符行距 + 2
                            startX = _OffSet.X
                            ' Measuring stops once a new line would begin below the visible
                            ' canvas.
                            If startY >= Me.画布尺寸.Height + _OffSet.Y Then Exit For
                        Else
                            startX += charSize.Width + Me.字符间距
                        End If
                    Next
                End Using
            Catch Ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' This mirrors GetLinkRects for 链接编辑 and fills 位置 and 区域匹配. Lk is passed ByRef, so the
        ''' caller's variable receives the changes even for a value type.
        ''' </summary>
        Private Sub GetLinkEditorRects(G As Graphics, ByRef Lk As 链接编辑, Source As String, X As Integer, Y As Integer)
            Try
                Lk.位置.Clear()
                Dim charSize As Size, lastString As Integer = Source.Length - 1, startX As Integer = X, startY As Integer = Y, rect As Rectangle
                Using SF As New StringFormat()
                    Dim Regions As Region(), BBox As RectangleF
                    SF.Alignment = StringAlignment.Near
                    SF.LineAlignment = StringAlignment.Near
                    SF.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                    SF.SetMeasurableCharacterRanges({New CharacterRange(0, 1)})

                    For i As Integer = 0 To lastString
                        Regions = G.MeasureCharacterRanges(Source(i).ToString, Me.字体, New RectangleF(0, 0, Int32.MaxValue, Int32.MaxValue), SF)
                        If Source(i).ToString = "" AndAlso startX <> _OffSet.X Then
                            startY += charSize.Height + Me.字符行距 + 2
                            startX = _OffSet.X + 2
                            Continue For
                        End If
                        BBox = Regions(0).GetBounds(G)
                        charSize = BBox.Size.ToSize()
                        '计算矩形框
                        rect = New Rectangle(startX - 2, startY - 2, charSize.Width + 4 + If(i < Source.Length - 1, Me.字符间距, 0), charSize.Height + 4)
                        Lk.位置.Add(rect)
                        If rect.Contains(链接传入坐标) Then
                            Lk.区域匹配 = True
                        End If
                        If startX + charSize.Width * 2 + Me.字符间距 < Me.画布尺寸.Width - 1 - Me.字符间距 + _OffSet.X Then
                            startX += charSize.Width + Me.字符间距
                        ElseIf _NextLine Then
                            startY += charSize.Height + Me.字符行距 + 2
                            startX = _OffSet.X
                            If startY >= Me.画布尺寸.Height + _OffSet.Y Then Exit For
                        Else
                            startX += charSize.Width + Me.字符间距
                        End If
                    Next
                End Using
            Catch Ex As Exception
            End Try
        End Sub

    End Class

End Class
End Namespace

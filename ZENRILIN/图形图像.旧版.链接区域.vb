' Computes a hit rectangle for each character of a text run in this colored-text image, and flags
' whether a given point falls inside any of them. GetLinkRects and GetLinkEditorRects run the same
' layout walk, one filling a 链接 and the other a 链接编辑. Each character is measured on its own with
' the image font, then advanced by 字间距. The walk wraps against the image width when _NextLine is
' set and stops once a row passes the bottom edge. 链接传入坐标 must be set before either walk, since
' every rectangle is tested against it.
Namespace ZENRILIN
Partial Public Class 图形图像

    <Serializable()>
    Partial Public Class 彩色文字图像
        ''' <summary>
        ''' Point tested against every rectangle built below; a hit sets the target's 鼠标已经进入 flag,
        ''' which these methods only ever set to True.
        ''' </summary>
        Friend 链接传入坐标 As Point

        Private Sub GetLinkRects(ByVal G As Graphics,
                                 ByVal Lk As 链接,
                                 ByVal Source As String, ByVal X As Integer, ByVal Y As Integer)
            Dim sf As StringFormat = Nothing
            ' Any exception is swallowed by the outer Catch, leaving only the rectangles added
            ' before the failure.
            Try
                ' Rectangles are rebuilt from scratch on each call, so hit areas from an earlier
                ' layout are dropped.
                Lk.最终内容区域.Clear()

                Dim RowX As Integer = X
                Dim RowY As Integer = Y
                sf = New StringFormat
                Try
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Near
                    sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                    ' A single range at index 0 makes MeasureCharacterRanges return one region,
                    ' the bounds of the lone character measured each time.
                    sf.SetMeasurableCharacterRanges({New CharacterRange(0, 1)})

                    Dim Regions As Region()
                    Dim PtWordRect As Rectangle
                    Dim 首个字符坐标 As RectangleF
                    Dim CharSize As SizeF
                    Dim WordSize As Size
                    Dim LastPos As Integer = Source.Length - 1
                    Dim pos As Integer = 0
                    Do While pos <= LastPos
                        ' The layout box is effectively unbounded, so GDI+ never clips or wraps
                        ' the measured character; the regions are disposed on both branches.
                        Regions = G.MeasureCharacterRanges(Source(pos).ToString(), Me.Font, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), sf)
                        ' A CRLF starts a new row only when RowX is off _OffSet.X; the extra
                        ' increment plus the loop's own skip both characters. When RowX equals
                        ' _OffSet.X, the two characters are laid out as ordinary glyphs.
                        If String.CompareOrdinal(Source, pos, vbCrLf, 0, 2) = 0 AndAlso RowX <> _OffSet.X Then
                            For Each Rg As Region In Regions : Rg.Dispose() : Next
                            ' Row height comes from the previous character, so a CRLF before any
                            ' character advances only by 行间距 + 2.
                            RowY += WordSize.Height + 行间距 + 2
                            RowX = _OffSet.X + 2
                            pos += 1
                        Else
                            首个字符坐标 = Regions(0).GetBounds(G)
                            For Each Rg As Region In Regions : Rg.Dispose() : Next
                            CharSize = 首个字符坐标.Size
                            WordSize = CharSize.ToSize()
                            ' Example: a 10x16 character at (20,5) with 字间距 3 gives
                            ' Rectangle(18,3,17,20); the last character omits the spacing, giving
                            ' width 14.
                            PtWordRect = New Rectangle(RowX - 2, RowY - 2, WordSize.Width + 4 + If(pos < Source.Length - 1, 字间距, 0), WordSize.Height + 4)
                            Lk.最终内容区域.Add(PtWordRect)
                            If PtWordRect.Contains(链接传入坐标) Then
                                Lk.鼠标已经进入 = True
                            End If
                            ' Room is reserved for this character plus one more of the same width.
                            ' With width 100, _OffSet.X 0, 字间距 2 and 10-pixel glyphs, RowX 70
                            ' passes (92 < 97) and moves to 82, while RowX 82 fails (104) and
                            ' wraps. With _NextLine False the row never wraps.
                            If RowX + WordSize.Width * 2 + 字间距 < Me.Size.Width - 1 - 字间距 + _OffSet.X OrElse Not _NextLine Then
                                RowX += WordSize.Width + 字间距
                            Else
                                RowY += WordSize.Height + 行间距 + 2
                                ' Wrapped rows start at _OffSet.X, whereas rows after a CRLF start
                                ' 2 pixels further right.
                                RowX = _OffSet.X
                                ' Once a row starts at or below the bottom edge, the remaining
                                ' characters get no rectangle.
                                If RowY >= Me.Size.Height + _OffSet.Y Then Exit Do
                            End If
                        End If
                        pos += 1
                    Loop
                Finally
                    If sf IsNot Nothing Then sf.Dispose()
                End Try
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Same walk as GetLinkRects for a 链接编辑; Lk is ByRef, but only its members change here.
        ''' Keep both walks in step so their hit areas match.
        ''' </summary>
        Private Sub GetLinkEditorRects(ByVal G As Graphics,
                                 ByRef Lk As 链接编辑,
                                 ByVal Source As String, ByVal X As Integer, ByVal Y As Integer)
            Dim sf As StringFormat = Nothing
            Try
                Lk.最终内容区域.Clear()

                Dim RowX As Integer = X
                Dim RowY As Integer = Y
                sf = New StringFormat
                Try
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Near
                    sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                    sf.SetMeasurableCharacterRanges({New CharacterRange(0, 1)})

                    Dim Regions As Region()
                    Dim PtWordRect As Rectangle
                    Dim LastWordsBounds As RectangleF
                    Dim CharSize As SizeF
                    Dim ChWord As Size
                    Dim LastPos As Integer = Source.Length - 1
                    Dim pos As Integer = 0
                    Do While pos <= LastPos
                        Regions = G.MeasureCharacterRanges(Source(pos).ToString(), Me.Font, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), sf)
                        If String.CompareOrdinal(Source, pos, vbCrLf, 0, 2) = 0 AndAlso RowX <> _OffSet.X Then
                            For Each Rg As Region In Regions : Rg.Dispose() : Next
                            RowY += ChWord.Height + 行间距 + 2
                            RowX = _OffSet.X + 2
                            pos += 1
                        Else
                            LastWordsBounds = Regions(0).GetBounds(G)
                            For Each Rg As Region In Regions : Rg.Dispose() : Next
                            CharSize = LastWordsBounds.Size
                            ChWord = CharSize.ToSize()
                            PtWordRect = New Rectangle(RowX - 2, RowY - 2, ChWord.Width + 4 + If(pos < Source.Length - 1, 字间距, 0), ChWord.Height + 4)
                            Lk.最终内容区域.Add(PtWordRect)
                            If PtWordRect.Contains(链接传入坐标) Then
                                Lk.鼠标已经进入 = True
                            End If
                            If RowX + ChWord.Width * 2 + 字间距 < Me.Size.Width - 1 - 字间距 + _OffSet.X OrElse Not _NextLine Then
                                RowX += ChWord.Width + 字间距
                            Else
                                RowY += ChWord.Height + 行间距 + 2
                                RowX = _OffSet.X
                                If RowY >= Me.Size.Height + _OffSet.Y Then Exit Do
                            End If
                        End If
                        pos += 1
                    Loop
                Finally
                    If sf IsNot Nothing Then sf.Dispose()
                End Try
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Class
End Namespace

' Lays out and draws a sequence of tagged text items onto a Graphics. It works character by
' character with a pen position (drawX, drawY) that wraps at the canvas width. As it draws, it
' rebuilds what other code can query afterwards: image regions, link, link-editor and link-image
' entries, value editors, the running line Y positions, the plain output text and the overall
' size. Each item's Key is first tested as one tag kind, which updates shared state such as
' _Color, TextFont2, _Link, _LinkEditor or the current block, and then the item's Value is drawn
' with the state in force. That state carries over from item to item, so a start tag affects every
' following item until its end tag. Graphics settings are saved on entry and restored on exit,
' also when an exception escapes the item loop.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Text

Namespace ZENRILIN
    Partial Friend Class CT图形图像
        Partial Public Class 彩色文字图像

            ''' <summary>
            ''' 内部方法，生成一个新的文图对象
            ''' </summary>
            ''' <param name="G">绘图目标</param>
            Private Sub MakeOutBitmapToGraphic2(G As Graphics, Optional 禁止重设绘制区域 As Boolean = True)
                ' The saved state covers the clip, SmoothingMode and TextRenderingHint, all of
                ' which this method changes while drawing. Both exits restore it, so the caller's
                ' Graphics comes back with its own settings.
                Dim mBackupState As GraphicsState = G.Save()
                ' RenderState holds the item being processed (Block) and supplies the MatchesBlock
                ' predicate used to find the current block in 块列表.
                Dim state As RenderState = Nothing
                Dim drawX, drawY, lineCount, rowHeight, tabX, gray, lineWidth As Integer
                Dim textSize As Size
                Dim tabValue As String
                Dim lineColor As Color
                Dim drawLine, valueEditorPending, blockVisible As Boolean
                Dim currentBlock As 文本块
                Dim charBounds As RectangleF
                Dim charSizeF As SizeF
                ' charSize stays at 0×0 until the first measurement. A tab wrap or a newline that
                ' comes before any character or image has been measured therefore moves drawY down
                ' by the line spacing only.
                Dim charSize As Size
                Dim img As Bitmap
                Dim imgInfo As 图像信息
                Dim imgTag, imgRest As String
                Dim imgSize As Size
                Dim imgY As Integer
                Dim sizedImg As Bitmap
                Dim imgRect As Rectangle
                Dim fileImg As Bitmap
                Dim fileImgInfo As 图像信息
                Dim fileImgTag, fileImgRest As String
                Dim fileImgSize As Size
                Dim sizedFileImg As Bitmap
                Dim fileImgY As Integer
                Dim fileImgRect As Rectangle
                Dim linkImg As 图像链接
                Dim linkImgSize As Size
                Dim sizedLinkImg As Bitmap
                Dim linkImgY As Integer
                Dim linkImgRect As Rectangle
                Dim localLinkImg As 图像链接
                Dim localLinkImgSize As Size
                Dim sizedLocalLinkImg As Bitmap
                Dim localLinkImgY As Integer
                Dim localLinkImgRect As Rectangle
                Dim link As 链接
                Dim linkEditor As 链接编辑
                Dim charIndex As Integer
                Dim charText As String
                Dim charRegions As Region()
                Dim outlineTint As Color
                Dim textColor As Color
                Dim underlineMode, editorUnderlineMode As _下划线
                Dim linkLineY, hoverLineY, editorLineY, editorHoverLineY As Integer
                Dim linkLineStart, linkLineEnd, hoverLineStart, hoverLineEnd As Point
                Dim editorLineStart, editorLineEnd, editorHoverLineStart, editorHoverLineEnd As Point

                Try
                    state = New RenderState(state)
                    ' Image regions are rebuilt on every pass, so after drawing _ImgsRct holds
                    ' only the images placed by this call.
                    _ImgsRct.Clear()
                    ' Plain text starts in 文字颜色, or in the disabled colour when 绘制禁用颜色 is set,
                    ' until a colour tag changes it.
                    _Color = 文字颜色
                    If _绘制禁用颜色 Then
                        _Color = _禁用文本颜色
                    End If
                    ' The pen starts at _OffSet. Every wrap later returns drawX to _OffSet.X, not
                    ' to 0.
                    drawX = _OffSet.X
                    drawY = _OffSet.Y
                    If DS表格行居中对齐 Then
                        ' Only the height of the measured sample is used. The unbounded width
                        ' keeps the sample on a single row.
                        rowHeight = MeasureColoredText(IntConstOps.DecodeString(11386, IntConstOps.Table), 字体, Integer.MaxValue, 2).Height
                        ' Rows are centred in _drawRegion by the height of one sample row. For example,
                        ' a row of 20 in a height of 100 with top 10 gives drawY = 50.
                        drawY = CInt((_drawRegion.Height - rowHeight) / 2 + _drawRegion.Top)
                    End If
                    ' The link, link-editor and link-image lists are emptied here and refilled
                    ' below as those elements are drawn. After a pass they describe only what this
                    ' pass placed.
                    LinkList.Clear()
                    LinkEditorList.Clear()
                    LinkImgList.Clear()
                    所有行Y坐标位置.Clear()
                    所有行Y坐标位置.Add(0)
                    ' The width is fixed to the canvas width and never changed afterwards. Only
                    ' the height is worked out as drawing proceeds.
                    textSize = New Size(Me.画布尺寸.Width, 0)
                    ' lineCount counts rows from 1. Newlines, tab wraps and automatic wraps each
                    ' add one.
                    lineCount = 1
                    ' These quality settings apply to the lines and images drawn directly on G.
                    ' Text quality is set per item through TextRenderingHint.
                    G.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                    G.CompositingQuality = CompositingQuality.HighQuality
                    ' _OutputText gathers the Value of every item that gets past the hidden-block
                    ' check. That includes any value-editor prefix and base64 decoding applied
                    ' before it.
                    _OutputText = ""
                    ' The working font starts from 字体 on every pass, so style tags from an
                    ' earlier pass do not carry over.
                    TextFont2 = 字体
                    ' This one StringFormat is shared by every measurement in the pass.
                    ' MeasureTrailingSpaces makes a space report its real width instead of zero.
                    ' The single range 0..1 makes MeasureCharacterRanges return one region, for
                    ' the first character.
                    Using SF As New StringFormat
                        SF.Alignment = StringAlignment.Near
                        SF.LineAlignment = StringAlignment.Near
                        SF.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                        SF.SetMeasurableCharacterRanges(New CharacterRange() {New CharacterRange(0, 1)})
                        ' No block is current at the start, so everything counts as visible until
                        ' a block tag is seen.
                        currentBlock = Nothing
                        blockVisible = True
                        ' Items are handled strictly in order, because each tag only changes state
                        ' for the items that come after it.
                        For index As Integer = 0 To _items.Count - 1
                            ' drawLine and valueEditorPending describe only the current item's
                            ' Key, so they are cleared before each item.
                            drawLine = False
                            valueEditorPending = False
                            state.Block = _items(index)
                            ' An item whose Key and Value are both empty is skipped without
                            ' touching any state. Key and Value are read through Length, so each
                            ' must hold a string. A Nothing there throws to the outer Catch, which
                            ' ends the pass without updating SizeWidth and SizeHeight.
                            If state.Block.Key.Length <> 0 OrElse state.Block.Value.Length <> 0 Then
                                ' Set again for each item that is processed.
                                G.TextRenderingHint = 文字清晰度
                                '处理标识符
                                If _IsColor(state.Block.Key) Then
                                    ' The tag's own colour is used for plain text from here on,
                                    ' unless drawing disabled, in which case the disabled colour
                                    ' still takes over.
                                    _Color = _GetColor(state.Block.Key)
                                    If _绘制禁用颜色 Then
                                        _Color = _禁用文本颜色
                                    End If
                                    _ColorStart = True
                                ElseIf IsBackColorTag(state.Block.Key) Then
                                    ' Background colour tags only set _BgColor and _BgColorStart
                                    ' here. Nothing in this method paints a background.
                                    _BgColorStart = True
                                    _BgColor = _GetColor(state.Block.Key)
                                    If _绘制禁用颜色 Then
                                        ' In disabled mode the background turns to a grey with the
                                        ' same alpha: the three channels are summed and the sum is
                                        ' divided by 3. For example, R 200, G 100, B 30 gives 330
                                        ' \ 3 = 110 for each channel.
                                        gray = _BgColor.R
                                        gray += _BgColor.G
                                        gray += _BgColor.B
                                        _BgColor = Color.FromArgb(_BgColor.A, gray \ 3, gray \ 3, gray \ 3)
                                    End If
                                ElseIf _IsColorEnd(state.Block.Key) Then
                                    _Color = 文字颜色
                                    If _绘制禁用颜色 Then
                                        _Color = _禁用文本颜色
                                    End If
                                    ' A colour end tag restores the base colour and applies 文字透明度
                                    ' as alpha, scaled from 0..1 to 0..255. For example, 0.5 gives
                                    ' CInt(127.5) = 128. A value outside 0..1 makes FromArgb
                                    ' throw, and the outer Catch then ends the pass.
                                    _Color = Color.FromArgb(CInt(_文字透明度 * 255.0F), _Color)
                                    _ColorStart = False
                                ElseIf _Is块(state.Block.Key) Then
                                    ' The current block is the first entry of 块列表 that
                                    ' state.MatchesBlock accepts for this item. If none matches,
                                    ' currentBlock is Nothing and blockVisible becomes False.
                                    currentBlock = 神扩展.神扩展.第一个(Of 文本块)(DirectCast(块列表, ICollection(Of 文本块)), AddressOf state.MatchesBlock)
                                    blockVisible = currentBlock IsNot Nothing AndAlso currentBlock.可见
                                ElseIf _Is块End(state.Block.Key) Then
                                    ' A block end tag returns to the state outside any block, in
                                    ' which all text counts as visible.
                                    currentBlock = Nothing
                                    blockVisible = True
                                ElseIf _IsColorEnd(state.Block.Key) Then
                                    _Color = 文字颜色
                                    If _绘制禁用颜色 Then
                                        _Color = _禁用文本颜色
                                    End If
                                    _ColorStart = False
                                ElseIf _IsBold(state.Block.Key) Then
                                    _Bold = True
                                    ' Start tags set the style bit with Or. The bold end tag
                                    ' clears it with And Not; the other end tags flip it with Xor,
                                    ' so they clear the style only when the style is currently set.
                                    TextFont2 = New Font(TextFont2.FontFamily, TextFont2.Size, TextFont2.Style Or FontStyle.Bold)
                                ElseIf _IsBoldEnd(state.Block.Key) Then
                                    _Bold = False
                                    TextFont2 = New Font(TextFont2.FontFamily, TextFont2.Size, TextFont2.Style And Not FontStyle.Bold)
                                ElseIf _IsItalic(state.Block.Key) Then
                                    _Italic = True
                                    TextFont2 = New Font(TextFont2.FontFamily, TextFont2.Size, TextFont2.Style Or FontStyle.Italic)
                                ElseIf _IsItalicEnd(state.Block.Key) Then
                                    _Italic = False
                                    TextFont2 = New Font(TextFont2.FontFamily, TextFont2.Size, TextFont2.Style Xor FontStyle.Italic)
                                ElseIf _IsUnderline(state.Block.Key) Then
                                    _Underline = True
                                    TextFont2 = New Font(TextFont2.FontFamily, TextFont2.Size, TextFont2.Style Or FontStyle.Underline)
                                ElseIf _IsUnderlineEnd(state.Block.Key) Then
                                    _Underline = False
                                    TextFont2 = New Font(TextFont2.FontFamily, TextFont2.Size, TextFont2.Style Xor FontStyle.Underline)
                                ElseIf _IsLink(state.Block.Key) Then
                                    ' The link and link-editor flags stay set across items until
                                    ' their end tags. Every item drawn while a flag is set adds
                                    ' its own entry and is coloured as a link or an editor.
                                    _Link = True
                                ElseIf _IsLinkEnd(state.Block.Key) Then
                                    _Link = False
                                ElseIf _IsLinkEditor(state.Block.Key) Then
                                    _LinkEditor = True
                                ElseIf _IsLinkEditorEnd(state.Block.Key) Then
                                    _LinkEditor = False
                                ElseIf _IsFont(state.Block.Key) Then
                                    ' Only the font family comes from the tag. The current size
                                    ' and style, including bold, italic and underline from earlier
                                    ' tags, are kept.
                                    TextFont2 = New Font(_GetFont(state.Block.Key), TextFont2.Size, TextFont2.Style)
                                    _FontStart = True
                                ElseIf _IsFontEnd(state.Block.Key) Then
                                    _FontStart = False
                                    ' Going back to 字体 also drops any bold, italic or
                                    ' underline added since the font tag.
                                    TextFont2 = 字体
                                ElseIf _IsLineA(state.Block.Key) Then
                                    ' The line is drawn further down, after the hidden-block
                                    ' check, so a line tag inside a hidden block draws nothing.
                                    drawLine = True
                                ElseIf _Is调整控件(state.Block.Key) Then
                                    ' The value editor is resolved and drawn in the inner Try
                                    ' below, so a failure there cannot end the pass.
                                    valueEditorPending = True
                                ElseIf _IsOffsetX(state.Block.Key) Then
                                    ' The tab value is the text after the first occurrence of the
                                    ' separator string. If the separator is missing, IndexOf
                                    ' returns -1, the +1 gives 0, and the whole Key is tested as a
                                    ' number.
                                    tabValue = state.Block.Key.Substring(state.Block.Key.IndexOf(IntConstOps.DecodeString(1034, IntConstOps.Table)) + 1)
                                    ' A non-numeric tab value is ignored and the pen stays where
                                    ' it is.
                                    If IsNumeric(Trim(tabValue)) Then
                                        tabX = CInt(Trim(tabValue))
                                        ' The tab position is measured from _OffSet.X. For
                                        ' example, a value of 50 with an offset of 10 moves the
                                        ' pen to 60, as long as 60 is below 画布尺寸.Width - 1.
                                        tabX += _OffSet.X
                                        If tabX < Me.画布尺寸.Width - 1 Then
                                            drawX = tabX
                                        Else
                                            lineCount += 1
                                            ' A tab past the right edge starts a new row instead.
                                            ' The row height comes from the last measured
                                            ' character.
                                            drawY += charSize.Height + 字符行距
                                            drawX = _OffSet.X
                                            If drawY >= Me.画布尺寸.Height + _OffSet.Y Then
                                                ' Once the pen is below the visible height plus
                                                ' _OffSet.Y, no further items are processed. The
                                                ' final height is still computed after the loop.
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If

                                ' Items inside a block whose 可见 is False are skipped only after
                                ' their tag has been applied. So colour, font and link tags inside
                                ' a hidden block still affect the text that follows the block.
                                If 神扩展.神扩展.存在(Of 文本块)(currentBlock) AndAlso Not currentBlock.可见 Then
                                    Continue For
                                End If

                                If drawLine Then
                                    ' A sample character measured in the base font 字体 gives both
                                    ' the start offset and the row height for the horizontal line.
                                    charBounds = G.MeasureCharacterRanges(IntConstOps.DecodeString(30072, IntConstOps.Table), 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), SF)(0).GetBounds(G)
                                    charSizeF = charBounds.Size
                                    charSize = charSizeF.ToSize()
                                    lineColor = GetLineAColor(state.Block.Key)
                                    lineWidth = getLineAWidth(state.Block.Key)
                                    ' The line runs from one sample width plus 字符间距 right of the
                                    ' pen to the right edge, at the row's middle less 1. For
                                    ' example, drawY 40 with a 16 px row gives y = 40 + 8 - 1 =
                                    ' 47.
                                    G.DrawLine(New Pen(lineColor, lineWidth), New Point(drawX + charSize.Width + 字符间距, CInt(drawY + charSize.Height / 2 - 1)), New Point(Me.画布尺寸.Width - 1, CInt(drawY + charSize.Height / 2 - 1)))
                                    ' Only drawX is reset. drawY stays the same, so text that
                                    ' follows starts at the left of the row the line was drawn on.
                                    drawX = _OffSet.X
                                    所有行Y坐标位置.Add(textSize.Height)
                                    drawLine = False
                                End If

                                ' Any exception from here on abandons the rest of this item
                                ' without a message, and the loop goes on with the next item.
                                Try
                                    '数值编辑器
                                    If valueEditorPending Then
                                        Try
                                            ' An existing editor for this Key is reused, so
                                            ' repeated passes keep the same 数值调整 instance. A new
                                            ' one is created only when none is found.
                                            Dim valueEditor As 数值调整 = _Find调整控件(state.Block.Key)
                                            If valueEditor Is Nothing Then
                                                valueEditor = _Get调整控件(state.Block.Key)
                                            End If
                                            ' An editor without a target is bound to 宿主 and then
                                            ' asked to resolve its bound property, before its
                                            ' value is read below.
                                            If valueEditor.TargetControl Is Nothing Then
                                                valueEditor.TargetControl = 宿主
                                                valueEditor.ResolveBoundProperty()
                                            End If
                                            ' The editor's rectangles are worked out from the
                                            ' current pen position, before the item's text moves
                                            ' the pen.
                                            GetChValueRects(G, valueEditor, drawX, drawY)
                                            ' ChValueList keeps each editor only once, however
                                            ' many passes or items refer to it.
                                            If Not ChValueList.Contains(valueEditor) Then
                                                ChValueList.Add(valueEditor)
                                            End If
                                            ' The editor's current value, after a separator
                                            ' string, is put in front of the item's own text. So
                                            ' it is drawn, and it enters _OutputText, like
                                            ' ordinary text. If anything above throws, the Value
                                            ' stays unchanged.
                                            state.Block.Value = IntConstOps.DecodeString(2362, IntConstOps.Table) & valueEditor.Value & state.Block.Value
                                        Catch ex As Exception
                                        End Try
                                        valueEditorPending = False
                                    End If

                                    '请求的图像
                                    If _IsImage(state.Block.Key) Then
                                        ' Caption and Path are parsed from the Key. When the
                                        ' lower-cased Key contains the path marker, the caption
                                        ' lies between the first separator and the terminator, and
                                        ' the path starts 5 characters past the start of the
                                        ' marker. If the terminator is missing, Substring gets a
                                        ' length of -1 and throws, and the item is skipped.
                                        img = Nothing
                                        imgInfo = New 图像信息
                                        With imgInfo
                                            imgTag = state.Block.Key
                                            If LCase(imgTag).Contains(IntConstOps.DecodeString(30078, IntConstOps.Table)) Then
                                                imgRest = imgTag.Substring(imgTag.IndexOf(IntConstOps.DecodeString(1034, IntConstOps.Table)) + 1)
                                                .Caption = Trim(imgRest.Substring(0, imgRest.IndexOf(IntConstOps.DecodeString(2764, IntConstOps.Table))))
                                                .Path = imgTag.Substring(imgTag.IndexOf(IntConstOps.DecodeString(30078, IntConstOps.Table)) + 5)
                                            ElseIf imgTag.Contains(IntConstOps.DecodeString(2764, IntConstOps.Table)) Then
                                                .Caption = Trim(imgTag.Substring(0, imgTag.IndexOf(IntConstOps.DecodeString(2764, IntConstOps.Table))))
                                            Else
                                                .Caption = Trim(imgTag.Substring(imgTag.IndexOf(IntConstOps.DecodeString(1034, IntConstOps.Table)) + 1))
                                            End If
                                        End With
                                        ' The first 字符间距 step is taken even when no image arrives,
                                        ' so an image tag always moves the pen by at least that
                                        ' much.
                                        drawX += 字符间距
                                        ' The only source for this image is a handler of 请求Img元素,
                                        ' which receives the caption together with img.
                                        RaiseEvent 请求Img元素(imgInfo.Caption, img)
                                        ' When img is still Nothing after the event, only the
                                        ' 字符间距 advance from above remains.
                                        If img IsNot Nothing Then
                                            ' A non-zero size in the tag scales the image by
                                            ' drawing it into a new bitmap of that size. The clone
                                            ' then replaces img, and the scratch bitmap is
                                            ' disposed.
                                            imgSize = _GetImageSize(state.Block.Key)
                                            If imgSize <> New Size(0, 0) Then
                                                sizedImg = New Bitmap(imgSize.Width, imgSize.Height)
                                                Using imgGraphics As Graphics = Graphics.FromImage(sizedImg)
                                                    imgGraphics.Clip = New Region(New Rectangle(0, 0, imgSize.Width, imgSize.Height))
                                                    imgGraphics.CompositingQuality = CompositingQuality.HighQuality
                                                    imgGraphics.DrawImage(img, New Rectangle(0, 0, imgSize.Width, imgSize.Height), New Rectangle(0, 0, img.Width, img.Height), GraphicsUnit.Pixel)
                                                End Using
                                                img = CType(sizedImg.Clone(), Bitmap)
                                                sizedImg.Dispose()
                                            End If
                                            ' The row height used for wrapping and vertical
                                            ' centring comes from a sample character in the base
                                            ' font, not from the image.
                                            charBounds = G.MeasureCharacterRanges(IntConstOps.DecodeString(30072, IntConstOps.Table), 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), SF)(0).GetBounds(G)
                                            charSizeF = charBounds.Size
                                            charSize = charSizeF.ToSize()
                                            ' The pen first jumps ahead by the full image width to
                                            ' test for a wrap, then steps back. Starting at X0,
                                            ' the image's left edge ends up at X0 + 3×字符间距. For
                                            ' example, X0 100, 字符间距 2 and a 30 px image: 102, then
                                            ' 136, then the image at 106, and the pen ends at 140.
                                            drawX += img.Width + 字符间距 + 2
                                            If drawX >= Me.画布尺寸.Width - 1 Then
                                                drawX = _OffSet.X
                                                ' After a wrap the step back goes below _OffSet.X,
                                                ' and the clamp below puts a wrapped image at the
                                                ' start of the new row.
                                                drawY += charSize.Height + 字符行距
                                            End If
                                            ' The image is centred vertically on the text row. A
                                            ' taller image goes above the row: a 30 px image on a
                                            ' 16 px row starts 7 px above drawY.
                                            imgY = CInt(drawY + (charSize.Height - img.Height) / 2)
                                            drawX += 字符间距 - img.Width - 2
                                            If drawX < _OffSet.X Then
                                                drawX = _OffSet.X
                                            End If
                                            imgRect = New Rectangle(drawX, imgY, img.Width, img.Height)
                                            imgInfo.Region = imgRect
                                            ' The region is stored before 创建图像 is raised, so
                                            ' handlers see where the image is placed.
                                            _ImgsRct.Add(imgInfo)
                                            RaiseEvent 创建图像(imgInfo)
                                            ' Clipping happens only when 禁止重设绘制区域 is False. The
                                            ' image rectangle is then widened by 2 px on every
                                            ' side, and this clip stays in force until something
                                            ' sets a new one.
                                            If Not 禁止重设绘制区域 Then
                                                G.Clip = New Region(New Rectangle(imgRect.X - 2, imgRect.Y - 2, imgRect.Width + 4, imgRect.Height + 4))
                                            End If
                                            ' SmoothingMode stays at 图像清晰度 for the rest of the
                                            ' pass, until the restore at the end.
                                            G.SmoothingMode = 图像清晰度
                                            G.DrawImage(img, imgRect, New Rectangle(0, 0, img.Width, img.Height), GraphicsUnit.Pixel)
                                            drawX += 字符间距 + img.Width + 2
                                            ' When no size was given, the bitmap disposed here is
                                            ' the one the handler supplied, so that bitmap is not
                                            ' usable after the event.
                                            img.Dispose()
                                        End If
                                    End If

                                    '直接读取的图像
                                    If _IsSImage(state.Block.Key) Then
                                        ' Parsed and placed the same way as a requested image. The
                                        ' difference is that the bitmap comes from _GetSImage for
                                        ' this Key instead of from an event.
                                        fileImg = Nothing
                                        fileImgInfo = New 图像信息
                                        With fileImgInfo
                                            fileImgTag = state.Block.Key
                                            If LCase(fileImgTag).Contains(IntConstOps.DecodeString(30078, IntConstOps.Table)) Then
                                                fileImgRest = fileImgTag.Substring(fileImgTag.IndexOf(IntConstOps.DecodeString(1034, IntConstOps.Table)) + 1)
                                                .Caption = Trim(fileImgRest.Substring(0, fileImgRest.IndexOf(IntConstOps.DecodeString(2764, IntConstOps.Table))))
                                                .Path = fileImgTag.Substring(fileImgTag.IndexOf(IntConstOps.DecodeString(30078, IntConstOps.Table)) + 5)
                                            ElseIf fileImgTag.Contains(IntConstOps.DecodeString(2764, IntConstOps.Table)) Then
                                                .Caption = Trim(fileImgTag.Substring(0, fileImgTag.IndexOf(IntConstOps.DecodeString(2764, IntConstOps.Table))))
                                            Else
                                                .Caption = Trim(fileImgTag.Substring(fileImgTag.IndexOf(IntConstOps.DecodeString(1034, IntConstOps.Table)) + 1))
                                            End If
                                        End With
                                        drawX += 字符间距
                                        ' If _GetSImage returns Nothing, only the 字符间距 step above
                                        ' is taken, and no region is recorded.
                                        fileImg = _GetSImage(state.Block.Key)
                                        If fileImg IsNot Nothing Then
                                            fileImgSize = _GetImageSize(state.Block.Key)
                                            If fileImgSize <> New Size(0, 0) Then
                                                sizedFileImg = New Bitmap(fileImgSize.Width, fileImgSize.Height)
                                                Using fileImgGraphics As Graphics = Graphics.FromImage(sizedFileImg)
                                                    fileImgGraphics.Clip = New Region(New Rectangle(0, 0, fileImgSize.Width, fileImgSize.Height))
                                                    fileImgGraphics.CompositingQuality = CompositingQuality.HighQuality
                                                    fileImgGraphics.DrawImage(fileImg, New Rectangle(0, 0, fileImgSize.Width, fileImgSize.Height), New Rectangle(0, 0, fileImg.Width, fileImg.Height), GraphicsUnit.Pixel)
                                                End Using
                                                fileImg = CType(sizedFileImg.Clone(), Bitmap)
                                                sizedFileImg.Dispose()
                                            End If
                                            charBounds = G.MeasureCharacterRanges(IntConstOps.DecodeString(30072, IntConstOps.Table), 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), SF)(0).GetBounds(G)
                                            charSizeF = charBounds.Size
                                            charSize = charSizeF.ToSize()
                                            ' Same jump-ahead, wrap test and step back as for
                                            ' requested images. A file image on an unwrapped row
                                            ' also starts 3×字符间距 right of where the pen was.
                                            drawX += fileImg.Width + 字符间距 + 2
                                            If drawX >= Me.画布尺寸.Width - 1 Then
                                                drawX = _OffSet.X
                                                drawY += charSize.Height + 字符行距
                                            End If
                                            fileImgY = CInt(drawY + (charSize.Height - fileImg.Height) / 2)
                                            drawX += 字符间距 - fileImg.Width - 2
                                            If drawX < _OffSet.X Then
                                                drawX = _OffSet.X
                                            End If
                                            fileImgRect = New Rectangle(drawX, fileImgY, fileImg.Width, fileImg.Height)
                                            fileImgInfo.Region = fileImgRect
                                            _ImgsRct.Add(fileImgInfo)
                                            RaiseEvent 创建图像(fileImgInfo)
                                            If Not 禁止重设绘制区域 Then
                                                G.Clip = New Region(New Rectangle(fileImgRect.X - 2, fileImgRect.Y - 2, fileImgRect.Width + 4, fileImgRect.Height + 4))
                                            End If
                                            G.SmoothingMode = 图像清晰度
                                            G.DrawImage(fileImg, fileImgRect, New Rectangle(0, 0, fileImg.Width, fileImg.Height), GraphicsUnit.Pixel)
                                            drawX += 字符间距 + fileImg.Width + 2
                                            ' When no size was given, this disposes the bitmap
                                            ' _GetSImage returned.
                                            fileImg.Dispose()
                                        End If
                                    End If

                                    '请求的链接图像
                                    If _IsLinkImg(state.Block.Key) Then
                                        Try
                                            ' If no 图像链接 matches the Key, Continue For skips the
                                            ' whole item, including its text, link handling and
                                            ' output text.
                                            linkImg = _GetLinkImg(state.Block.Key)
                                            If linkImg Is Nothing Then
                                                Continue For
                                            End If
                                            drawX += 字符间距
                                            ' The handler receives the link's Source and Picture
                                            ' and can supply the picture. If it stays Nothing,
                                            ' only the 字符间距 step remains and nothing is added to
                                            ' LinkImgList.
                                            RaiseEvent 请求Img元素(linkImg.Source, linkImg.Picture)
                                            If linkImg.Picture IsNot Nothing Then
                                                linkImgSize = _GetImageSize(state.Block.Key)
                                                If linkImgSize <> New Size(0, 0) Then
                                                    sizedLinkImg = New Bitmap(linkImgSize.Width, linkImgSize.Height)
                                                    Using linkImgGraphics As Graphics = Graphics.FromImage(sizedLinkImg)
                                                        linkImgGraphics.Clip = New Region(New Rectangle(0, 0, linkImgSize.Width, linkImgSize.Height))
                                                        linkImgGraphics.CompositingQuality = CompositingQuality.HighQuality
                                                        linkImgGraphics.DrawImage(linkImg.Picture, New Rectangle(0, 0, linkImgSize.Width, linkImgSize.Height), New Rectangle(0, 0, linkImg.Picture.Width, linkImg.Picture.Height), GraphicsUnit.Pixel)
                                                    End Using
                                                    linkImg.Picture = CType(sizedLinkImg.Clone(), Bitmap)
                                                    sizedLinkImg.Dispose()
                                                End If
                                                charBounds = G.MeasureCharacterRanges(IntConstOps.DecodeString(30072, IntConstOps.Table), 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), SF)(0).GetBounds(G)
                                                charSizeF = charBounds.Size
                                                charSize = charSizeF.ToSize()
                                                drawX += linkImg.Picture.Width + 字符间距 + 2
                                                If drawX >= Me.画布尺寸.Width - 1 Then
                                                    drawX = _OffSet.X
                                                    ' A wrap caused by a link image moves down 2 px more
                                                    ' than a wrap caused by a plain image, the same as a
                                                    ' wrap caused by text.
                                                    drawY += charSize.Height + 字符行距 + 2
                                                End If
                                                linkImgY = CInt(drawY + (charSize.Height - linkImg.Picture.Height) / 2)
                                                drawX += 字符间距 - linkImg.Picture.Width - 2
                                                If drawX < _OffSet.X Then
                                                    drawX = _OffSet.X
                                                End If
                                                linkImgRect = New Rectangle(drawX, linkImgY, linkImg.Picture.Width, linkImg.Picture.Height)
                                                ' Area records where the picture was drawn, in the
                                                ' same coordinates as the link rectangles.
                                                linkImg.Area = linkImgRect
                                                If Not 禁止重设绘制区域 Then
                                                    G.Clip = New Region(New Rectangle(linkImgRect.X - 2, linkImgRect.Y - 2, linkImgRect.Width + 4, linkImgRect.Height + 4))
                                                End If
                                                G.SmoothingMode = 图像清晰度
                                                G.DrawImage(linkImg.Picture, linkImgRect, New Rectangle(0, 0, linkImg.Picture.Width, linkImg.Picture.Height), GraphicsUnit.Pixel)
                                                ' The entry added to LinkImgList keeps its Area. Its
                                                ' Picture is disposed right after drawing, so users
                                                ' of the list can rely on Area but not on Picture.
                                                LinkImgList.Add(linkImg)
                                                drawX += 字符间距 + linkImg.Picture.Width + 2
                                                linkImg.Picture.Dispose()
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    '直接读取的链接图像
                                    If _IsLinksImg(state.Block.Key) Then
                                        Try
                                            ' Placed like a requested link image, but the picture
                                            ' must already be on the 图像链接 from _GetLinksImg. No
                                            ' event is raised, and a Nothing result skips the
                                            ' whole item.
                                            localLinkImg = _GetLinksImg(state.Block.Key)
                                            If localLinkImg Is Nothing Then
                                                Continue For
                                            End If
                                            drawX += 字符间距
                                            If localLinkImg.Picture IsNot Nothing Then
                                                localLinkImgSize = _GetImageSize(state.Block.Key)
                                                If localLinkImgSize <> New Size(0, 0) Then
                                                    sizedLocalLinkImg = New Bitmap(localLinkImgSize.Width, localLinkImgSize.Height)
                                                    Using localLinkImgGraphics As Graphics = Graphics.FromImage(sizedLocalLinkImg)
                                                        localLinkImgGraphics.Clip = New Region(New Rectangle(0, 0, localLinkImgSize.Width, localLinkImgSize.Height))
                                                        localLinkImgGraphics.CompositingQuality = CompositingQuality.HighQuality
                                                        localLinkImgGraphics.DrawImage(localLinkImg.Picture, New Rectangle(0, 0, localLinkImgSize.Width, localLinkImgSize.Height), New Rectangle(0, 0, localLinkImg.Picture.Width, localLinkImg.Picture.Height), GraphicsUnit.Pixel)
                                                    End Using
                                                    localLinkImg.Picture = CType(sizedLocalLinkImg.Clone(), Bitmap)
                                                    sizedLocalLinkImg.Dispose()
                                                End If
                                                charBounds = G.MeasureCharacterRanges(IntConstOps.DecodeString(30072, IntConstOps.Table), 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), SF)(0).GetBounds(G)
                                                charSizeF = charBounds.Size
                                                charSize = charSizeF.ToSize()
                                                ' This jump-ahead leaves out the 2 px that the other
                                                ' image kinds add. On an unwrapped row the picture
                                                ' starts at the pen position plus 3×字符间距 - 2.
                                                drawX += localLinkImg.Picture.Width + 字符间距
                                                If drawX >= Me.画布尺寸.Width - 1 Then
                                                    drawX = _OffSet.X
                                                    drawY += charSize.Height + 字符行距 + 2
                                                End If
                                                localLinkImgY = CInt(drawY + (charSize.Height - localLinkImg.Picture.Height) / 2)
                                                drawX += 字符间距 - localLinkImg.Picture.Width - 2
                                                If drawX < _OffSet.X Then
                                                    drawX = _OffSet.X
                                                End If
                                                localLinkImgRect = New Rectangle(drawX, localLinkImgY, localLinkImg.Picture.Width, localLinkImg.Picture.Height)
                                                localLinkImg.Area = localLinkImgRect
                                                If Not 禁止重设绘制区域 Then
                                                    G.Clip = New Region(New Rectangle(localLinkImgRect.X - 2, localLinkImgRect.Y - 2, localLinkImgRect.Width + 4, localLinkImgRect.Height + 4))
                                                End If
                                                G.SmoothingMode = 图像清晰度
                                                G.DrawImage(localLinkImg.Picture, localLinkImgRect, New Rectangle(0, 0, localLinkImg.Picture.Width, localLinkImg.Picture.Height), GraphicsUnit.Pixel)
                                                LinkImgList.Add(localLinkImg)
                                                drawX += 字符间距 + localLinkImg.Picture.Width + 2
                                                localLinkImg.Picture.Dispose()
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    ' In base64 mode the Value is decoded as UTF-8 bytes. If
                                    ' decoding fails, the Value is kept as it is and drawn as
                                    ' plain text.
                                    If _base64Mode Then
                                        Try
                                            state.Block.Value = Encoding.UTF8.GetString(Convert.FromBase64String(state.Block.Value))
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    '链接
                                    If _Link Then
                                        ' Each item drawn while _Link is set yields its own 链接
                                        ' from _GetLink, with Text set to the item's Value and
                                        ' rectangles measured from the current pen position. A
                                        ' link that spans several items therefore gives several
                                        ' entries. _LastLink holds the current item's link, and
                                        ' the per-character colouring below depends on it.
                                        link = New 链接
                                        link = _GetLink(state.Block.Key)
                                        link.Text = state.Block.Value
                                        GetLinkRects(G, link, state.Block.Value, drawX, drawY)
                                        LinkList.Add(link)
                                        _LastLink = link
                                        RaiseEvent 创建链接(link)
                                    Else
                                        _LastLink = Nothing
                                    End If

                                    '链接编辑
                                    If _LinkEditor Then
                                        linkEditor = New 链接编辑
                                        ' Like links, each item drawn inside a link-editor tag
                                        ' adds its own 链接编辑, with rectangles measured from the pen
                                        ' position before the text is drawn.
                                        linkEditor = _GetLinkEditor(state.Block.Key)
                                        GetLinkEditorRects(G, linkEditor, state.Block.Value, drawX, drawY)
                                        LinkEditorList.Add(linkEditor)
                                        _LastLinkEditor = linkEditor
                                    Else
                                        _LastLinkEditor = Nothing
                                    End If

                                    _OutputText &= state.Block.Value

                                    '逐字渲染
                                    For charIndex = 0 To state.Block.Value.Length - 1
                                        If state.Block.Value IsNot Nothing Then
                                            If state.Block.Value.Length <> 0 Then
                                                ' Two particular characters are replaced by
                                                ' substitute strings for measuring and drawing. The
                                                ' newline test below still looks at the original
                                                ' character.
                                                charText = state.Block.Value.Chars(charIndex).ToString()
                                                If charText = IntConstOps.DecodeString(5498, IntConstOps.Table) Then
                                                    charText = IntConstOps.DecodeString(12374, IntConstOps.Table)
                                                End If
                                                If charText = IntConstOps.DecodeString(30092, IntConstOps.Table) Then
                                                    charText = IntConstOps.DecodeString(12190, IntConstOps.Table)
                                                End If
                                                ' Widths come from 字体 while drawing uses
                                                ' TextFont2, so bold, italic and font tags change
                                                ' how glyphs look but not the advance between
                                                ' characters.
                                                charRegions = G.MeasureCharacterRanges(charText, 字体, New Rectangle(0, 0, Integer.MaxValue, Integer.MaxValue), SF)
                                                ' A newline moves the pen only while blockVisible is
                                                ' True, and it draws nothing. The step down uses the
                                                ' previous character's height: 16 px with 字符行距 4
                                                ' gives 22. After a block tag that matched no block,
                                                ' newlines fall to the Else branch and are measured
                                                ' and drawn like any other character.
                                                If state.Block.Value.Chars(charIndex).ToString() = IntConstOps.DecodeString(2534, IntConstOps.Table) AndAlso blockVisible Then
                                                    '换行
                                                    lineCount += 1
                                                    drawY += charSize.Height + 字符行距 + 2
                                                    drawX = _OffSet.X
                                                Else
                                                    ' The bounds of the first range give the size of
                                                    ' this one character. That size is also what later
                                                    ' wraps and the final height use.
                                                    charBounds = charRegions(0).GetBounds(G)
                                                    charSizeF = charBounds.Size
                                                    charSize = charSizeF.ToSize()
                                                    If Not 禁止重设绘制区域 Then
                                                        ' The clip is the character cell widened by
                                                        ' 字符间距 + 8 and heightened by 字符行距 + 4, so
                                                        ' the outline and underline fit.
                                                        G.Clip = New Region(New Rectangle(drawX - 2, drawY - 2, charSize.Width + 字符间距 + 8, charSize.Height + 字符行距 + 4))
                                                    End If
                                                    '描边
                                                    If 绘制描边 Then
                                                        ' The outline is skipped when 描边颜色 is fully
                                                        ' transparent. Otherwise the glyph is drawn eight
                                                        ' times, offset by one pixel in every direction,
                                                        ' before the fill, so the fill sits on top.
                                                        outlineTint = 描边颜色
                                                        If outlineTint.A <> 0 Then
                                                            Using outlineBrush As New SolidBrush(描边颜色)
                                                                G.DrawString(charText, TextFont2, outlineBrush, New Point(drawX - 1, drawY - 1))
                                                                G.DrawString(charText, TextFont2, outlineBrush, New Point(drawX - 1, drawY + 1))
                                                                G.DrawString(charText, TextFont2, outlineBrush, New Point(drawX - 1, drawY))
                                                                G.DrawString(charText, TextFont2, outlineBrush, New Point(drawX + 1, drawY - 1))
                                                                G.DrawString(charText, TextFont2, outlineBrush, New Point(drawX, drawY - 1))
                                                                G.DrawString(charText, TextFont2, outlineBrush, New Point(drawX + 1, drawY + 1))
                                                                G.DrawString(charText, TextFont2, outlineBrush, New Point(drawX, drawY + 1))
                                                                G.DrawString(charText, TextFont2, outlineBrush, New Point(drawX + 1, drawY))
                                                            End Using
                                                        End If
                                                    End If
                                                    ' Link and editor text starts from 链接颜色, or
                                                    ' from the disabled colour when drawing disabled.
                                                    textColor = 链接颜色
                                                    If _绘制禁用颜色 Then
                                                        textColor = 禁用文本颜色
                                                    End If
                                                    '链接下划线
                                                    If _LastLink IsNot Nothing Then
                                                        ' Each underline segment runs from 字符间距 before
                                                        ' the character to 2 px past it, so segments of
                                                        ' neighbouring characters join into one line. The
                                                        ' link's own colour wins over 链接下划线颜色, and the
                                                        ' disabled colour wins over both.
                                                        underlineMode = _链接下划线
                                                        ' With 始终显示 every link character is underlined. With
                                                        ' 鼠标悬浮时显示 the underline, and the switch to 链接热点颜色 or
                                                        ' the link's own colour, happen only while the
                                                        ' link's Locked and Enabled are both True.
                                                        If underlineMode = _下划线.始终显示 Then
                                                            ' The underline sits _LinkLineOffSet below the
                                                            ' bottom of the character. For example, drawY 40, a
                                                            ' 16 px character and an offset of 1 give y = 57.
                                                            linkLineY = drawY + charSize.Height + _LinkLineOffSet
                                                            linkLineStart = New Point(drawX - 字符间距, linkLineY)
                                                            linkLineEnd = New Point(drawX + charSize.Width + 2, linkLineY)
                                                            G.DrawLine(New Pen(If(Not _绘制禁用颜色 AndAlso _LastLink.Enabled, If(_LastLink.LinkColor <> Color.Empty, _LastLink.LinkColor, 链接下划线颜色), 禁用文本颜色)), linkLineStart, linkLineEnd)
                                                        ElseIf underlineMode = _下划线.鼠标悬浮时显示 Then
                                                            If _LastLink.Locked AndAlso _LastLink.Enabled Then
                                                                textColor = 链接热点颜色
                                                                If _LastLink.LinkColor <> Color.Empty Then
                                                                    textColor = _LastLink.LinkColor
                                                                End If
                                                                If _绘制禁用颜色 OrElse Not _LastLink.Enabled Then
                                                                    textColor = 禁用文本颜色
                                                                End If
                                                                hoverLineY = drawY + charSize.Height + _LinkLineOffSet
                                                                hoverLineStart = New Point(drawX - 字符间距, hoverLineY)
                                                                hoverLineEnd = New Point(drawX + charSize.Width + 2, hoverLineY)
                                                                G.DrawLine(New Pen(If(Not _绘制禁用颜色 AndAlso _LastLink.Enabled, If(_LastLink.LinkColor <> Color.Empty, _LastLink.LinkColor, 链接下划线颜色), 禁用文本颜色)), hoverLineStart, hoverLineEnd)
                                                            End If
                                                        End If
                                                    End If
                                                    ' Link text colour, from lowest to highest priority:
                                                    ' textColor as set above, then the link's own
                                                    ' LinkColor when it is not empty, then the disabled
                                                    ' colour for disabled drawing or a disabled link.
                                                    If _Link Then
                                                        If _LastLink.LinkColor <> Color.Empty Then
                                                            textColor = _LastLink.LinkColor
                                                        End If
                                                        If _绘制禁用颜色 OrElse Not _LastLink.Enabled Then
                                                            textColor = 禁用文本颜色
                                                        End If
                                                        G.DrawString(charText, TextFont2, New SolidBrush(textColor), New Point(drawX, drawY))
                                                    End If
                                                    '链接编辑下划线
                                                    If _LastLinkEditor IsNot Nothing Then
                                                        ' Link editors follow the same underline setting as
                                                        ' links, but always use 链接下划线颜色.
                                                        editorUnderlineMode = _链接下划线
                                                        ' For link editors the hover underline depends on
                                                        ' 区域匹配 instead of Locked and Enabled. Disabled
                                                        ' drawing replaces both the line colour and the hot
                                                        ' colour.
                                                        If editorUnderlineMode = _下划线.始终显示 Then
                                                            editorLineY = drawY + charSize.Height + _LinkLineOffSet
                                                            editorLineStart = New Point(drawX - 字符间距, editorLineY)
                                                            editorLineEnd = New Point(drawX + charSize.Width + 2, editorLineY)
                                                            G.DrawLine(New Pen(If(_绘制禁用颜色, 禁用文本颜色, 链接下划线颜色)), editorLineStart, editorLineEnd)
                                                        ElseIf editorUnderlineMode = _下划线.鼠标悬浮时显示 Then
                                                            ' Only in this case does editor text change to
                                                            ' 链接热点颜色. Otherwise it keeps 链接颜色, or the disabled
                                                            ' colour.
                                                            If _LastLinkEditor.区域匹配 Then
                                                                textColor = 链接热点颜色
                                                                If _绘制禁用颜色 Then
                                                                    textColor = 禁用文本颜色
                                                                End If
                                                                editorHoverLineY = drawY + charSize.Height + _LinkLineOffSet
                                                                editorHoverLineStart = New Point(drawX - 字符间距, editorHoverLineY)
                                                                editorHoverLineEnd = New Point(drawX + charSize.Width + 2, editorHoverLineY)
                                                                G.DrawLine(New Pen(If(_绘制禁用颜色, 禁用文本颜色, 链接下划线颜色)), editorHoverLineStart, editorHoverLineEnd)
                                                            End If
                                                        End If
                                                    End If
                                                    ' When a character is inside both a link and a link
                                                    ' editor, it is drawn twice, and the editor colour
                                                    ' ends up on top.
                                                    If _LinkEditor Then
                                                        If _绘制禁用颜色 Then
                                                            textColor = 禁用文本颜色
                                                        End If
                                                        G.DrawString(charText, TextFont2, New SolidBrush(textColor), New Point(drawX, drawY))
                                                    End If
                                                    ' Text outside links and editors uses _Color, which
                                                    ' reflects the latest colour tag, end tag and
                                                    ' disabled state.
                                                    If Not _Link Then
                                                        If Not _LinkEditor Then
                                                            G.DrawString(charText, TextFont2, New SolidBrush(_Color), New Point(drawX, drawY))
                                                        End If
                                                    End If
                                                    '下一字符位置
                                                    If index < _items.Count - 1 OrElse charIndex < state.Block.Value.Length - 1 Then
                                                        ' The wrap check looks one character ahead and needs
                                                        ' room for two characters plus 字符间距. For
                                                        ' example, with width 200, offset 0, 字符间距 2,
                                                        ' drawX 170 and a 14 px character: 170 + 28 + 2 =
                                                        ' 200 ≥ 197, so the line wraps. Without _NextLine,
                                                        ' drawX keeps growing past the right edge. Exit For
                                                        ' here leaves only the character loop, and later
                                                        ' items are still processed.
                                                        If drawX + charSize.Width * 2 + 字符间距 >= Me.画布尺寸.Width - 1 - 字符间距 + _OffSet.X AndAlso _NextLine Then
                                                            lineCount += 1
                                                            drawY += charSize.Height + 字符行距 + 2
                                                            drawX = _OffSet.X
                                                            ' The cut-off is the canvas height plus _OffSet.Y.
                                                            ' For example, height 100 and offset 5 stop the
                                                            ' character loop once drawY reaches 105.
                                                            If drawY >= Me.画布尺寸.Height + _OffSet.Y Then
                                                                Exit For
                                                            End If
                                                        Else
                                                            ' Without a wrap, the pen moves by the character's
                                                            ' own width plus 字符间距, for example 14 + 2 = 16.
                                                            drawX += charSize.Width + 字符间距
                                                        End If
                                                    End If
                                                    ' The terms simplify to drawY + 字符行距 +
                                                    ' charSize.Height. For example, drawY 40, 字符行距 4
                                                    ' and a 16 px character give 60. One entry is added
                                                    ' per drawn character, not per line.
                                                    textSize.Height = drawY + 字符行距 * (lineCount + 1) - (字符行距 * lineCount - charSize.Height)
                                                    所有行Y坐标位置.Add(textSize.Height)
                                                End If
                                            End If
                                        End If
                                    Next
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                    End Using
                    ' The final height uses the last drawY and the last measured character. If the
                    ' text ended with a newline, drawY has already moved down, so the empty last
                    ' row is counted. For example, drawY 62, 字符行距 4 and a 16 px character give 82.
                    ' If no character was ever measured, the height is drawY + 字符行距.
                    textSize.Height = drawY + 字符行距 * (lineCount + 1) - (字符行距 * lineCount - charSize.Height)
                    ' The measured size is what 上次绘制总尺寸 reports.
                    SizeWidth = textSize.Width
                    SizeHeight = textSize.Height
                    ' The restore undoes the clip, SmoothingMode and TextRenderingHint changes
                    ' made during the pass.
                    G.Restore(mBackupState)
                Catch ex As Exception
                    ' After an exception the Graphics is restored, but SizeWidth and SizeHeight
                    ' keep their earlier values. The lists and _OutputText keep whatever was added
                    ' before the failure.
                    G.Restore(mBackupState)
                End Try
            End Sub

        End Class
    End Class
End Namespace

' Renders the tagged item list `_items` into a fresh `OutBitmap` sized to `尺寸`, moving a pen
' position (`posX`, `posY`) from `_OffSet` left to right and wrapping lines. Each item's Tag is
' tested first. A matching start or end tag changes shared state such as `_Color`, `TextFont2`,
' `_Link`, `_LinkEditor` and the current text block, and other tags insert rules, value-adjust
' controls or images at the pen. The item's Text is then drawn one character at a time. Placed
' images, links, link editors and image links are collected into `_ImgsRct`, `LinkList`,
' `LinkEditorList` and `LinkImgList`, and line bottoms go into `所有行Y坐标位置`. `ReplaceTextFont2`
' swaps the working font so that intermediate fonts are disposed but the base font `字体` is not.
Imports System.Drawing.Drawing2D
Imports System.Text

Namespace ZENRILIN
    Partial Public Class 图形图像
        Partial Public Class 彩色文字图像
            ''' <summary>
            ''' Any exception inside the outer Try is swallowed, so a failure stops rendering and
            ''' leaves `OutBitmap` holding only what was drawn so far. `_Color` and `TextFont2` are
            ''' reset at the start. `_Link`, `_LinkEditor`, `_Bold`, `_Italic`, `_Underline` and
            ''' `_OutputText` are fields that are not reset here, so they carry over from earlier
            ''' state.
            ''' </summary>
            Private Sub MakeOutBitmap()
                Dim posX As Integer
                Dim posY As Integer
                Dim lineIndex As Integer
                Dim textHeight As Integer
                ' Only `Height` is ever updated. It holds the bottom of the current line plus line
                ' spacing and feeds `所有行Y坐标位置`.
                Dim lineSize As Size
                Dim scope As PageFilterScope = Nothing
                Dim block As 文本块
                ' False only while a block-start tag found no matching block in `块列表`. It gates
                ' the line-break character handling in the inner loop.
                Dim blockVisible As Boolean
                Dim lastIndex As Integer
                Dim drawRule As Boolean
                Dim adjustValue As Boolean
                Dim positionText As String
                Dim positionX As Integer
                ' Keeps the last measured character size across items. A position tag that wraps
                ' before any character has been measured advances `posY` only by `行距`, because the
                ' Size is still zero.
                Dim charSize As Size
                Dim ruleColor As Color
                Dim ruleWidth As Integer
                Dim valueAdjust As 数值调整
                Dim requestedImage As Bitmap
                Dim imageInfo As 图像信息
                Dim tagText As String
                Dim dataText As String
                Dim targetSize As Size
                Dim scaledImage As Bitmap
                Dim imageTop As Integer
                Dim imageRect As Rectangle
                Dim tagImage As Bitmap
                Dim imageInfo2 As 图像信息
                Dim tagText2 As String
                Dim dataText2 As String
                Dim linkImage As 图像链接
                Dim link As 链接
                Dim linkEditor As 链接编辑
                Dim lastCharIndex As Integer
                Dim ch As String
                Dim ranges As Region()
                Dim charColor As Color
                Dim underlineMode As _下划线
                Dim lineY As Integer
                Dim nextX As Integer
                Try
                    ' The pen starts at the configured offset. Every wrap later returns `posX` to
                    ' `_OffSet.X`, not to 0.
                    posX = _OffSet.X
                    posY = _OffSet.Y
                    _ImgsRct.Clear()
                    ' Vertical centring measures one line's height and places it in the middle of
                    ' the bitmap, ignoring `_OffSet.Y`. For example, a height of 30 and a text
                    ' height of 14 give posY = (30 - 14) / 2 = 8.
                    If DS表格行居中对齐 Then
                        textHeight = 测量文本尺寸("", 字体, Integer.MaxValue, 2).Height
                        posY = CInt((尺寸.Height - textHeight) / 2)
                    End If
                    ' The collections are rebuilt on every render, so they only ever describe the
                    ' bitmap just produced.
                    LinkList.Clear()
                    LinkEditorList.Clear()
                    ClearImageLinks(LinkImgList)
                    ' Entry 0 is seeded as the top of the first line. Later entries are appended
                    ' per character and per horizontal rule.
                    ClearIntegers(所有行Y坐标位置)
                    所有行Y坐标位置.Add(0)
                    lineSize = New Size(尺寸.Width, 0)
                    ' Line counting starts at 1. The count is also used in the `lineSize` height
                    ' formula below.
                    lineIndex = 1
                    ' The previous bitmap is disposed before it is replaced, so callers must not
                    ' keep a reference to an old `OutBitmap`.
                    If OutBitmap IsNot Nothing Then
                        OutBitmap.Dispose()
                    End If
                    OutBitmap = New Bitmap(尺寸.Width, 尺寸.Height)
                    Using g As Graphics = Graphics.FromImage(OutBitmap)
                        ' The scope carries the item being processed. Its `MatchesBlock` method
                        ' later serves as the filter that finds the text block for a block-start
                        ' tag.
                        scope = New PageFilterScope(scope)
                        scope.Item = Nothing
                        g.SmoothingMode = SmoothingMode.HighQuality
                        ' `TextFont2` is the working font that style and font tags replace. It
                        ' begins as the base font `字体`.
                        TextFont2 = 字体
                        _Color = 文本颜色
                        If _绘制禁用颜色 Then
                            _Color = _禁用文本颜色
                        End If
                        ' A single character range (0,1) makes `MeasureCharacterRanges` return the
                        ' box of exactly the first character. `MeasureTrailingSpaces` gives spaces
                        ' a real width instead of zero.
                        Using measureFormat As New StringFormat()
                            measureFormat.Alignment = StringAlignment.Near
                            measureFormat.LineAlignment = StringAlignment.Near
                            measureFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                            measureFormat.SetMeasurableCharacterRanges(New CharacterRange() {New CharacterRange(0, 1)})
                            block = Nothing
                            blockVisible = True
                            ' When `_items` is empty, lastIndex is -1, the loop body never runs
                            ' and the bitmap stays blank apart from the optional shadow.
                            lastIndex = _items.Length - 1
                            For itemIndex As Integer = 0 To lastIndex
                                drawRule = False
                                adjustValue = False
                                scope.Item = _items(itemIndex)
                                ' An item with neither tag nor text is skipped before any state or
                                ' position changes.
                                If scope.Item.Tag.Length = 0 AndAlso scope.Item.Text.Length = 0 Then
                                    Continue For
                                End If
                                ' Reapplied for each item because image drawing below changes the
                                ' Graphics smoothing settings.
                                g.TextRenderingHint = 文本渲染模式

                                ' This is an ElseIf chain, so at most one state tag takes effect
                                ' per item, and the first predicate that matches wins. The rule,
                                ' value-adjust and image checks further down are separate Ifs and
                                ' can still run for the same tag.
                                If 是颜色开始(scope.Item.Tag) Then
                                    ' Colour tags do not nest. The end tag restores `文本颜色` and not
                                    ' the colour that was active before the start tag.
                                    _Color = 取颜色(scope.Item.Tag)
                                    If _绘制禁用颜色 Then
                                        _Color = _禁用文本颜色
                                    End If
                                    _ColorStart = True
                                ElseIf 是文本块开始(scope.Item.Tag) Then
                                    ' The filter delegate is created once and reused. It reads
                                    ' `scope.Item`, which is why `scope.Item` is updated before
                                    ' each tag is tested.
                                    If scope.Filter Is Nothing Then
                                        scope.Filter = AddressOf scope.MatchesBlock
                                    End If
                                    block = 神扩展.神扩展.第一个(Of 文本块)(块列表, scope.Filter)
                                    ' If no block matches, block is Nothing and blockVisible is
                                    ' False. Text still draws in that case, but the line-break
                                    ' handling in the character loop is skipped.
                                    blockVisible = block IsNot Nothing AndAlso block.可见
                                ElseIf 是文本块结束(scope.Item.Tag) Then
                                    block = Nothing
                                    blockVisible = True
                                ElseIf 是颜色结束(scope.Item.Tag) Then
                                    _Color = 文本颜色
                                    If _绘制禁用颜色 Then
                                        _Color = _禁用文本颜色
                                    End If
                                    _ColorStart = False
                                ElseIf 是粗体开始(scope.Item.Tag) Then
                                    _Bold = True
                                    ' Each style change builds a new Font from the current working
                                    ' font. This keeps any family chosen by a font tag and any
                                    ' styles already applied.
                                    ReplaceTextFont2(New Font(TextFont2.Name, TextFont2.Size, TextFont2.Style Or FontStyle.Bold))
                                ElseIf 是粗体结束(scope.Item.Tag) Then
                                    _Bold = False
                                    ' Closing bold clears the style whether or not it is set.
                                    ' Italic and underline closing use Xor, which toggles the
                                    ' style, so an unmatched end tag turns it on instead.
                                    ReplaceTextFont2(New Font(TextFont2.Name, TextFont2.Size, TextFont2.Style And Not FontStyle.Bold))
                                ElseIf 是斜体开始(scope.Item.Tag) Then
                                    _Italic = True
                                    ReplaceTextFont2(New Font(TextFont2.Name, TextFont2.Size, TextFont2.Style Or FontStyle.Italic))
                                ElseIf 是斜体结束(scope.Item.Tag) Then
                                    _Italic = False
                                    ReplaceTextFont2(New Font(TextFont2.Name, TextFont2.Size, TextFont2.Style Xor FontStyle.Italic))
                                ElseIf 是下划线开始(scope.Item.Tag) Then
                                    _Underline = True
                                    ReplaceTextFont2(New Font(TextFont2.Name, TextFont2.Size, TextFont2.Style Or FontStyle.Underline))
                                ElseIf 是下划线结束(scope.Item.Tag) Then
                                    _Underline = False
                                    ReplaceTextFont2(New Font(TextFont2.Name, TextFont2.Size, TextFont2.Style Xor FontStyle.Underline))
                                ElseIf 是链接开始(scope.Item.Tag) Then
                                    _Link = True
                                ElseIf 是链接结束(scope.Item.Tag) Then
                                    _Link = False
                                ElseIf 是链接编辑开始(scope.Item.Tag) Then
                                    _LinkEditor = True
                                ElseIf 是链接编辑结束(scope.Item.Tag) Then
                                    _LinkEditor = False
                                ElseIf 是字体开始(scope.Item.Tag) Then
                                    ' A font tag changes only the family and keeps the current
                                    ' size and style.
                                    ReplaceTextFont2(New Font(取字体名称(scope.Item.Tag), TextFont2.Size, TextFont2.Style))
                                    _FontStart = True
                                ElseIf 是字体结束(scope.Item.Tag) Then
                                    _FontStart = False
                                    ' Restoring `字体` also removes any bold, italic or underline
                                    ' style set after it, while the `_Bold`, `_Italic` and
                                    ' `_Underline` flags keep their values.
                                    ReplaceTextFont2(字体)
                                ElseIf 是横线(scope.Item.Tag) Then
                                    drawRule = True
                                ElseIf 是数值调整(scope.Item.Tag) Then
                                    adjustValue = True
                                ElseIf 是定位(scope.Item.Tag) Then
                                    ' The part of the tag after the separator is read as an
                                    ' absolute X position measured from `_OffSet.X`. Non-numeric
                                    ' text leaves the pen where it is.
                                    positionText = scope.Item.Tag.Substring(scope.Item.Tag.IndexOf("") + 1)
                                    If IsNumeric(positionText.Trim()) Then
                                        positionX = CInt(positionText.Trim())
                                        positionX += _OffSet.X
                                        ' For example, with width 200 and offset 5: "120" gives
                                        ' 125 < 199, so the pen jumps there. "250" gives 255,
                                        ' which starts a new line at the offset instead.
                                        If positionX < 尺寸.Width - 1 Then
                                            posX = positionX
                                        Else
                                            lineIndex += 1
                                            posY += charSize.Height + 行距
                                            posX = _OffSet.X
                                            If posY >= 尺寸.Height + _OffSet.Y Then
                                                ' This Exit For sits directly in the item loop, so
                                                ' it ends rendering of all remaining items once the
                                                ' pen passes the bottom edge.
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If

                                ' Tag processing above has already run, so colour, font and link
                                ' flags still change inside a hidden block. Only drawing, output
                                ' text and collection of objects are skipped for its items.
                                If 神扩展.神扩展.存在(Of 文本块)(block) Then
                                    If Not block.可见 Then
                                        Continue For
                                    End If
                                End If

                                If drawRule Then
                                    ' The size is measured from a probe string in the base font.
                                    ' The line runs from just past that glyph to the right edge,
                                    ' at half the glyph height minus 1. For example, posX 10,
                                    ' width 8, 字距 2, posY 20 and height 14 give a line from x 20
                                    ' to the edge at y 26.
                                    charSize = g.MeasureCharacterRanges("", 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), measureFormat)(0).GetBounds(g).Size.ToSize()
                                    ruleColor = 取横线颜色(scope.Item.Tag)
                                    ruleWidth = 取横线宽度(scope.Item.Tag)
                                    g.DrawLine(New Pen(ruleColor, ruleWidth), New Point(posX + charSize.Width + 字距, CInt(posY + charSize.Height / 2 - 1)), New Point(尺寸.Width - 1, CInt(posY + charSize.Height / 2 - 1)))
                                    ' The pen returns to the left offset, but `posY` is not
                                    ' advanced. Whatever follows the rule starts at the same Y.
                                    posX = _OffSet.X
                                    所有行Y坐标位置.Add(lineSize.Height)
                                    drawRule = False
                                End If

                                If adjustValue Then
                                    Try
                                        ' An existing value-adjust object is reused when found,
                                        ' and one is created otherwise. Its control is initialised
                                        ' only once, with the host set first, because
                                        ' initialisation depends on it.
                                        valueAdjust = 查找数值调整(scope.Item.Tag)
                                        If valueAdjust Is Nothing Then
                                            valueAdjust = 创建数值调整(scope.Item.Tag)
                                        End If
                                        If valueAdjust.控件 Is Nothing Then
                                            valueAdjust.宿主 = 宿主
                                            valueAdjust.初始化()
                                        End If
                                        绘制数值调整(g, valueAdjust, posX, posY)
                                        ' Membership is checked so that repeated renders do not
                                        ' add the same object twice.
                                        If Not ChValueList.Contains(valueAdjust) Then
                                            ChValueList.Add(valueAdjust)
                                        End If
                                        ' The display text is put in front of the item text. The
                                        ' character loop below then draws it and advances the pen
                                        ' past it like ordinary text.
                                        scope.Item.Text = "" & valueAdjust.显示文本 & scope.Item.Text
                                    Catch ex As Exception
                                    End Try
                                    adjustValue = False
                                End If

                                If 是请求图像(scope.Item.Tag) Then
                                    requestedImage = Nothing
                                    imageInfo = New 图像信息()
                                    With imageInfo
                                        tagText = scope.Item.Tag
                                        ' Three tag shapes are handled: one that carries both a
                                        ' name and trailing data, one whose name comes before a
                                        ' separator, and one whose name follows it.
                                        If tagText.ToLower().Contains("") Then
                                            dataText = tagText.Substring(tagText.IndexOf("") + 1)
                                            .名称 = dataText.Substring(0, dataText.IndexOf("")).Trim()
                                            .数据 = tagText.Substring(tagText.IndexOf("") + 5)
                                        ElseIf tagText.Contains("") Then
                                            .名称 = tagText.Substring(0, tagText.IndexOf("")).Trim()
                                        Else
                                            .名称 = tagText.Substring(tagText.IndexOf("") + 1).Trim()
                                        End If
                                    End With
                                    posX += 字距
                                    ' A handler is expected to fill `requestedImage` for the
                                    ' request key. If none does, nothing is drawn and the only
                                    ' effect is the `字距` advance above.
                                    RaiseEvent 请求Img元素(imageInfo.请求键, requestedImage)
                                    If requestedImage IsNot Nothing Then
                                        targetSize = 取图像尺寸(scope.Item.Tag)
                                        ' A zero target size means the image is drawn at its
                                        ' natural size. Otherwise it is redrawn into a bitmap of
                                        ' the requested size, and the temporary bitmap is disposed
                                        ' after cloning.
                                        If targetSize <> New Size(0, 0) Then
                                            scaledImage = New Bitmap(targetSize.Width, targetSize.Height)
                                            Using imageGraphics As Graphics = Graphics.FromImage(scaledImage)
                                                imageGraphics.Clip = New Region(New Rectangle(0, 0, targetSize.Width, targetSize.Height))
                                                imageGraphics.CompositingQuality = CompositingQuality.HighQuality
                                                imageGraphics.DrawImage(requestedImage, New Rectangle(0, 0, targetSize.Width, targetSize.Height), New Rectangle(0, 0, requestedImage.Width, requestedImage.Height), GraphicsUnit.Pixel)
                                            End Using
                                            requestedImage = CType(scaledImage.Clone(), Bitmap)
                                            scaledImage.Dispose()
                                        End If
                                        charSize = g.MeasureCharacterRanges("", 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), measureFormat)(0).GetBounds(g).Size.ToSize()
                                        ' The width is added provisionally to test whether the
                                        ' image fits on the line, and the next step subtracts it
                                        ' again. Without a wrap the image lands at the entry
                                        ' position plus 3 × `字距`. With p0 = 10, 字距 = 2 and W = 16:
                                        ' 12, then 32, then 34, and afterwards the pen moves to
                                        ' 54.
                                        posX += requestedImage.Width + 字距 + 2
                                        If posX >= 尺寸.Width - 1 Then
                                            posX = _OffSet.X
                                            ' Wrapping uses the probe glyph height measured just
                                            ' above, not the height of the last character.
                                            posY += charSize.Height + 行距
                                        End If
                                        ' The image is centred vertically on the text line. For
                                        ' example, posY 20, glyph height 14 and image height 20
                                        ' give a top of 17.
                                        imageTop = CInt(posY + (charSize.Height - requestedImage.Height) / 2)
                                        posX += 字距 - requestedImage.Width - 2
                                        ' After a wrap, subtracting the width would put the pen
                                        ' left of the margin, for example 0 + 2 - 16 - 2 = -16, so
                                        ' it is clamped to the offset. This leaves the image at
                                        ' the start of the new line.
                                        If posX < _OffSet.X Then
                                            posX = _OffSet.X
                                        End If
                                        imageRect = New Rectangle(posX, imageTop, requestedImage.Width, requestedImage.Height)
                                        imageInfo.区域 = imageRect
                                        ' The final rectangle is recorded and announced before
                                        ' drawing, so listeners see exactly where the image is
                                        ' placed.
                                        _ImgsRct.Add(imageInfo)
                                        RaiseEvent 创建图像(imageInfo)
                                        g.SmoothingMode = 平滑模式
                                        g.DrawImage(requestedImage, imageRect, New Rectangle(0, 0, requestedImage.Width, requestedImage.Height), GraphicsUnit.Pixel)
                                        posX += 字距 + requestedImage.Width + 2
                                        ' The drawn bitmap is disposed here. For a scaled image
                                        ' that is the clone, and for an unscaled image it is the
                                        ' bitmap the handler supplied.
                                        requestedImage.Dispose()
                                    End If
                                End If

                                ' This follows the same layout as the requested-image path above,
                                ' but the bitmap comes from `取图像` for the tag instead of from the
                                ' request event.
                                If 是图像(scope.Item.Tag) Then
                                    tagImage = Nothing
                                    imageInfo2 = New 图像信息()
                                    With imageInfo2
                                        tagText2 = scope.Item.Tag
                                        If tagText2.ToLower().Contains("") Then
                                            dataText2 = tagText2.Substring(tagText2.IndexOf("") + 1)
                                            .名称 = dataText2.Substring(0, dataText2.IndexOf("")).Trim()
                                            .数据 = tagText2.Substring(tagText2.IndexOf("") + 5)
                                        ElseIf tagText2.Contains("") Then
                                            .名称 = tagText2.Substring(0, tagText2.IndexOf("")).Trim()
                                        Else
                                            .名称 = tagText2.Substring(tagText2.IndexOf("") + 1).Trim()
                                        End If
                                    End With
                                    posX += 字距
                                    ' A Nothing result skips placement entirely, apart from the
                                    ' `字距` already added.
                                    tagImage = 取图像(scope.Item.Tag)
                                    If tagImage IsNot Nothing Then
                                        targetSize = 取图像尺寸(scope.Item.Tag)
                                        If targetSize <> New Size(0, 0) Then
                                            scaledImage = New Bitmap(targetSize.Width, targetSize.Height)
                                            Using imageGraphics As Graphics = Graphics.FromImage(scaledImage)
                                                imageGraphics.Clip = New Region(New Rectangle(0, 0, targetSize.Width, targetSize.Height))
                                                imageGraphics.CompositingQuality = CompositingQuality.HighQuality
                                                imageGraphics.DrawImage(tagImage, New Rectangle(0, 0, targetSize.Width, targetSize.Height), New Rectangle(0, 0, tagImage.Width, tagImage.Height), GraphicsUnit.Pixel)
                                            End Using
                                            tagImage = CType(scaledImage.Clone(), Bitmap)
                                            scaledImage.Dispose()
                                        End If
                                        charSize = g.MeasureCharacterRanges("", 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), measureFormat)(0).GetBounds(g).Size.ToSize()
                                        posX += tagImage.Width + 字距 + 2
                                        If posX >= 尺寸.Width - 1 Then
                                            posX = _OffSet.X
                                            posY += charSize.Height + 行距
                                        End If
                                        imageTop = CInt(posY + (charSize.Height - tagImage.Height) / 2)
                                        posX += 字距 - tagImage.Width - 2
                                        If posX < _OffSet.X Then
                                            posX = _OffSet.X
                                        End If
                                        imageRect = New Rectangle(posX, imageTop, tagImage.Width, tagImage.Height)
                                        imageInfo2.区域 = imageRect
                                        _ImgsRct.Add(imageInfo2)
                                        RaiseEvent 创建图像(imageInfo2)
                                        g.SmoothingMode = 平滑模式
                                        g.DrawImage(tagImage, imageRect, New Rectangle(0, 0, tagImage.Width, tagImage.Height), GraphicsUnit.Pixel)
                                        posX += 字距 + tagImage.Width + 2
                                        ' The bitmap returned by `取图像` or its scaled clone is
                                        ' disposed after drawing.
                                        tagImage.Dispose()
                                    End If
                                End If

                                If 是图像链接(scope.Item.Tag) Then
                                    Try
                                        ' If no image link can be built from the tag, Continue For
                                        ' skips the rest of this item, including its text.
                                        Dim imageLink As 图像链接 = 取图像链接(scope.Item.Tag)
                                        If imageLink Is Nothing Then
                                            Continue For
                                        End If
                                        posX += 字距
                                        ' The request event is given the link's `图片` member to
                                        ' fill. The null check and the layout that follow use its
                                        ' `图像` member.
                                        RaiseEvent 请求Img元素(imageLink.请求键, imageLink.图片)
                                        If imageLink.图像 IsNot Nothing Then
                                            targetSize = 取图像尺寸(scope.Item.Tag)
                                            If targetSize <> New Size(0, 0) Then
                                                scaledImage = New Bitmap(targetSize.Width, targetSize.Height)
                                                Using imageGraphics As Graphics = Graphics.FromImage(scaledImage)
                                                    imageGraphics.Clip = New Region(New Rectangle(0, 0, targetSize.Width, targetSize.Height))
                                                    imageGraphics.CompositingQuality = CompositingQuality.HighQuality
                                                    imageGraphics.DrawImage(imageLink.图片, New Rectangle(0, 0, targetSize.Width, targetSize.Height), New Rectangle(0, 0, imageLink.图片.Width, imageLink.图片.Height), GraphicsUnit.Pixel)
                                                End Using
                                                imageLink.图片 = CType(scaledImage.Clone(), Bitmap)
                                                scaledImage.Dispose()
                                            End If
                                            charSize = g.MeasureCharacterRanges("", 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), measureFormat)(0).GetBounds(g).Size.ToSize()
                                            posX += imageLink.图像.Width + 字距 + 2
                                            If posX >= 尺寸.Width - 1 Then
                                                posX = _OffSet.X
                                                ' Wrapping here adds 2 more pixels than the plain
                                                ' image paths do.
                                                posY += charSize.Height + 行距 + 2
                                            End If
                                            imageTop = CInt(posY + (charSize.Height - imageLink.图像.Height) / 2)
                                            posX += 字距 - imageLink.图像.Width - 2
                                            If posX < _OffSet.X Then
                                                posX = _OffSet.X
                                            End If
                                            imageRect = New Rectangle(posX, imageTop, imageLink.图像.Width, imageLink.图像.Height)
                                            imageLink.区域 = imageRect
                                            g.SmoothingMode = 平滑模式
                                            g.DrawImage(imageLink.图像, imageRect, New Rectangle(0, 0, imageLink.图像.Width, imageLink.图像.Height), GraphicsUnit.Pixel)
                                            ' The link is registered with its final `区域` so that
                                            ' it can be matched later by position.
                                            LinkImgList.Add(imageLink)
                                            posX += 字距 + imageLink.图像.Width + 2
                                            imageLink.图像.Dispose()
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If

                                ' Unlike the image-link path, no request event is raised. Because
                                ' the provisional advance omits the +2, an image that does not
                                ' wrap lands at entry + 3 × `字距` - 2.
                                If 是链接图像(scope.Item.Tag) Then
                                    Try
                                        ' A Nothing result skips the rest of the item through
                                        ' Continue For, just as in the image-link path.
                                        linkImage = 取链接图像(scope.Item.Tag)
                                        If linkImage Is Nothing Then
                                            Continue For
                                        End If
                                        posX += 字距
                                        If linkImage.图像 IsNot Nothing Then
                                            targetSize = 取图像尺寸(scope.Item.Tag)
                                            If targetSize <> New Size(0, 0) Then
                                                scaledImage = New Bitmap(targetSize.Width, targetSize.Height)
                                                Using imageGraphics As Graphics = Graphics.FromImage(scaledImage)
                                                    imageGraphics.Clip = New Region(New Rectangle(0, 0, targetSize.Width, targetSize.Height))
                                                    imageGraphics.CompositingQuality = CompositingQuality.HighQuality
                                                    imageGraphics.DrawImage(linkImage.图片, New Rectangle(0, 0, targetSize.Width, targetSize.Height), New Rectangle(0, 0, linkImage.图片.Width, linkImage.图片.Height), GraphicsUnit.Pixel)
                                                End Using
                                                linkImage.图片 = CType(scaledImage.Clone(), Bitmap)
                                                scaledImage.Dispose()
                                            End If
                                            charSize = g.MeasureCharacterRanges("", 字体, New RectangleF(0, 0, Integer.MaxValue, Integer.MaxValue), measureFormat)(0).GetBounds(g).Size.ToSize()
                                            posX += linkImage.图像.Width + 字距
                                            If posX >= 尺寸.Width - 1 Then
                                                posX = _OffSet.X
                                                posY += charSize.Height + 行距 + 2
                                            End If
                                            imageTop = CInt(posY + (charSize.Height - linkImage.图像.Height) / 2)
                                            posX += 字距 - linkImage.图像.Width - 2
                                            If posX < _OffSet.X Then
                                                posX = _OffSet.X
                                            End If
                                            imageRect = New Rectangle(posX, imageTop, linkImage.图像.Width, linkImage.图像.Height)
                                            linkImage.区域 = imageRect
                                            g.SmoothingMode = 平滑模式
                                            g.DrawImage(linkImage.图像, imageRect, New Rectangle(0, 0, linkImage.图像.Width, linkImage.图像.Height), GraphicsUnit.Pixel)
                                            ' The link image is recorded with its final rectangle
                                            ' after drawing, together with the links collected
                                            ' above.
                                            LinkImgList.Add(linkImage)
                                            posX += 字距 + linkImage.图像.Width + 2
                                            linkImage.图像.Dispose()
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If

                                ' When the flag is set, item text is decoded from Base64 as UTF-8
                                ' before it is drawn and appended to `_OutputText`. Text that does
                                ' not decode is left unchanged.
                                If _Bs64 Then
                                    Try
                                        scope.Item.Text = Encoding.UTF8.GetString(Convert.FromBase64String(scope.Item.Text))
                                    Catch ex As Exception
                                    End Try
                                End If

                                ' `_LastLink` tracks the link of the current item only. It is
                                ' cleared for every item drawn outside a link, so the underline
                                ' and colour logic in the character loop applies only inside link
                                ' tags.
                                If _Link Then
                                    link = New 链接()
                                    ' The link object returned for the tag replaces the fresh one.
                                    ' It receives the item text before it is drawn, listed and
                                    ' announced.
                                    link = 取链接(scope.Item.Tag)
                                    link.文本 = scope.Item.Text
                                    绘制链接(g, link, scope.Item.Text, posX, posY)
                                    LinkList.Add(link)
                                    _LastLink = link
                                    RaiseEvent 创建链接(link)
                                Else
                                    _LastLink = Nothing
                                End If

                                If _LinkEditor Then
                                    linkEditor = New 链接编辑()
                                    ' This mirrors the link path for link editors, without a
                                    ' creation event.
                                    linkEditor = 取链接编辑(scope.Item.Tag)
                                    绘制链接编辑(g, linkEditor, scope.Item.Text, posX, posY)
                                    LinkEditorList.Add(linkEditor)
                                    _LastLinkEditor = linkEditor
                                Else
                                    _LastLinkEditor = Nothing
                                End If

                                ' Text is appended whether or not it is then drawn. `_OutputText`
                                ' is not cleared in this method, so it accumulates across renders.
                                _OutputText &= scope.Item.Text
                                lastCharIndex = scope.Item.Text.Length - 1
                                ' Empty text gives lastCharIndex = -1, so the loop does not run.
                                For charIndex As Integer = 0 To lastCharIndex
                                    If scope.Item.Text Is Nothing OrElse scope.Item.Text.Length = 0 Then
                                        Continue For
                                    End If
                                    ch = scope.Item.Text.Chars(charIndex).ToString()
                                    ' The two substitutions change only the string that is
                                    ' measured and drawn. The line-break test below reads the
                                    ' original character from Text.
                                    If ch = "" Then
                                        ch = ""
                                    End If
                                    If ch = "" Then
                                        ch = ""
                                    End If
                                    ' Advance widths are measured with the base font `字体`. Bold,
                                    ' italic or font-tag changes alter the drawn glyphs in
                                    ' `TextFont2` but not the spacing.
                                    ranges = g.MeasureCharacterRanges(ch, 字体, New Rectangle(0, 0, Integer.MaxValue, Integer.MaxValue), measureFormat)
                                    ' A matching character moves the pen to the next line instead
                                    ' of being drawn. The step uses the previous `charSize`
                                    ' height, because the size for this character is not assigned
                                    ' until after the test.
                                    If scope.Item.Text.Chars(charIndex).ToString() = "" Then
                                        If blockVisible Then
                                            lineIndex += 1
                                            posY += charSize.Height + 行距 + 2
                                            posX = _OffSet.X
                                            ' This Continue For belongs to the character loop, so
                                            ' only the current character is skipped and no line-Y
                                            ' entry is added for it.
                                            Continue For
                                        End If
                                    End If
                                    charSize = ranges(0).GetBounds(g).Size.ToSize()

                                    ' The outline is produced by drawing the glyph in the outline
                                    ' colour at all eight one-pixel neighbours before the fill is
                                    ' drawn on top. A fully transparent outline colour skips the
                                    ' eight extra draws.
                                    If 启用描边 AndAlso 描边颜色.A <> 0 Then
                                        Using strokeBrush As New SolidBrush(描边颜色)
                                            g.DrawString(ch, TextFont2, strokeBrush, New Point(posX - 1, posY - 1))
                                            g.DrawString(ch, TextFont2, strokeBrush, New Point(posX - 1, posY + 1))
                                            g.DrawString(ch, TextFont2, strokeBrush, New Point(posX - 1, posY))
                                            g.DrawString(ch, TextFont2, strokeBrush, New Point(posX + 1, posY - 1))
                                            g.DrawString(ch, TextFont2, strokeBrush, New Point(posX, posY - 1))
                                            g.DrawString(ch, TextFont2, strokeBrush, New Point(posX + 1, posY + 1))
                                            g.DrawString(ch, TextFont2, strokeBrush, New Point(posX, posY + 1))
                                            g.DrawString(ch, TextFont2, strokeBrush, New Point(posX + 1, posY))
                                        End Using
                                    End If

                                    ' This is the starting colour for link and link-editor text.
                                    ' Plain text uses `_Color` instead.
                                    charColor = 链接颜色
                                    If _绘制禁用颜色 Then
                                        charColor = 禁用颜色
                                    End If

                                    If _LastLink IsNot Nothing Then
                                        underlineMode = _链接下划线
                                        If underlineMode = _下划线.始终显示 Then
                                            lineY = posY + charSize.Height + _LinkLineOffSet
                                            ' The pen colour takes the disabled colour when
                                            ' drawing is disabled or the link is unavailable.
                                            ' Otherwise it uses the link's own colour if one is
                                            ' set, and `链接下划线颜色` if not. The line spans from 字距
                                            ' left of the glyph to 2 pixels past its right edge.
                                            Using underlinePen As New Pen(If(_绘制禁用颜色 OrElse Not _LastLink.可用, 禁用颜色, If(_LastLink.颜色 <> Color.Empty, _LastLink.颜色, 链接下划线颜色)))
                                                g.DrawLine(underlinePen, New Point(posX - 字距, lineY), New Point(posX + charSize.Width + 2, lineY))
                                            End Using
                                        ElseIf underlineMode = _下划线.鼠标悬浮时显示 Then
                                            ' In hover mode, the underline and hover colour appear
                                            ' only while the link reports the mouse over it and
                                            ' the link is enabled.
                                            If _LastLink.鼠标悬浮 Then
                                                If _LastLink.可用 Then
                                                    charColor = 链接悬浮颜色
                                                    If _LastLink.颜色 <> Color.Empty Then
                                                        charColor = _LastLink.颜色
                                                    End If
                                                    If _绘制禁用颜色 OrElse Not _LastLink.可用 Then
                                                        charColor = 禁用颜色
                                                    End If
                                                    lineY = posY + charSize.Height + _LinkLineOffSet
                                                    g.DrawLine(New Pen(If(_绘制禁用颜色 OrElse Not _LastLink.可用, 禁用颜色, If(_LastLink.颜色 <> Color.Empty, _LastLink.颜色, 链接下划线颜色))), New Point(posX - 字距, lineY), New Point(posX + charSize.Width + 2, lineY))
                                                End If
                                            End If
                                        End If
                                    End If

                                    If _Link Then
                                        ' A link's own colour overrides the hover colour chosen
                                        ' above. The hover colour therefore survives only for
                                        ' links without their own colour.
                                        If _LastLink.颜色 <> Color.Empty Then
                                            charColor = _LastLink.颜色
                                        End If
                                        If _绘制禁用颜色 OrElse Not _LastLink.可用 Then
                                            charColor = 禁用颜色
                                        End If
                                        Using linkBrush As New SolidBrush(charColor)
                                            g.DrawString(ch, TextFont2, linkBrush, New Point(posX, posY))
                                        End Using
                                    End If

                                    If _LastLinkEditor IsNot Nothing Then
                                        underlineMode = _链接下划线
                                        If underlineMode = _下划线.始终显示 Then
                                            lineY = posY + charSize.Height + _LinkLineOffSet
                                            ' The link-editor underline follows the same modes as
                                            ' links, but without a per-editor colour or an
                                            ' availability check.
                                            g.DrawLine(New Pen(If(_绘制禁用颜色, 禁用颜色, 链接下划线颜色)), New Point(posX - 字距, lineY), New Point(posX + charSize.Width + 2, lineY))
                                        ElseIf underlineMode = _下划线.鼠标悬浮时显示 Then
                                            If _LastLinkEditor.鼠标悬浮 Then
                                                charColor = 链接悬浮颜色
                                                If _绘制禁用颜色 Then
                                                    charColor = 禁用颜色
                                                End If
                                                lineY = posY + charSize.Height + _LinkLineOffSet
                                                g.DrawLine(New Pen(If(_绘制禁用颜色, 禁用颜色, 链接下划线颜色)), New Point(posX - 字距, lineY), New Point(posX + charSize.Width + 2, lineY))
                                            End If
                                        End If
                                    End If

                                    If _LinkEditor Then
                                        If _绘制禁用颜色 Then
                                            charColor = 禁用颜色
                                        End If
                                        ' If both link and link-editor flags are on, the character
                                        ' is drawn twice, once by each branch.
                                        g.DrawString(ch, TextFont2, New SolidBrush(charColor), New Point(posX, posY))
                                    End If

                                    ' Ordinary text is drawn with the colour from the most recent
                                    ' colour tag, or with the disabled colour.
                                    If Not _Link AndAlso Not _LinkEditor Then
                                        Using textBrush As New SolidBrush(_Color)
                                            g.DrawString(ch, TextFont2, textBrush, New Point(posX, posY))
                                        End Using
                                    End If

                                    ' The pen advances after every character except the very last
                                    ' character of the last item.
                                    If itemIndex < _items.Length - 1 OrElse charIndex < scope.Item.Text.Length - 1 Then
                                        ' The fit test looks two character widths ahead. For
                                        ' example, with width 100, offset 0, 字距 1 and W 8: at posX
                                        ' 80, nextX is 97 < 98, so the pen advances to 89. At posX
                                        ' 85, nextX is 102, which triggers a wrap.
                                        nextX = posX + charSize.Width * 2 + 字距
                                        If nextX < 尺寸.Width - 1 - 字距 + _OffSet.X Then
                                            posX += charSize.Width + 字距
                                        ElseIf _NextLine Then
                                            lineIndex += 1
                                            posY += charSize.Height + 行距 + 2
                                            posX = _OffSet.X
                                            If posY >= 尺寸.Height + _OffSet.Y Then
                                                ' This Exit For ends only the character loop. The
                                                ' item loop continues, and later items are still
                                                ' measured and drawn below the bitmap.
                                                Exit For
                                            End If
                                        Else
                                            posX += charSize.Width + 字距
                                        End If
                                    End If
                                    ' This simplifies to posY + 行距 + charSize.Height, the bottom
                                    ' of the current line plus spacing. For example, 40 + 4 + 14 =
                                    ' 58. One entry is added per character, not per line.
                                    lineSize.Height = posY + 行距 * (lineIndex + 1) - (行距 * lineIndex - charSize.Height)
                                    所有行Y坐标位置.Add(lineSize.Height)
                                Next
                            Next
                        End Using
                    End Using
                    ' The shadow is applied only after the Graphics object has been disposed, so
                    ' it works on the finished bitmap.
                    If 绘制阴影 Then
                        添加阴影(OutBitmap, 阴影偏移X, 阴影偏移Y, 阴影颜色)
                    End If
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            ''' Disposes the outgoing working font unless it is the base font `字体` or the very font
            ''' being installed. This ensures `字体` is never disposed by tag handling.
            ''' </summary>
            Private Sub ReplaceTextFont2(newFont As Font)
                If TextFont2 IsNot Nothing AndAlso TextFont2 IsNot 字体 AndAlso TextFont2 IsNot newFont Then
                    TextFont2.Dispose()
                End If
                TextFont2 = newFont
            End Sub
        End Class
    End Class
End Namespace

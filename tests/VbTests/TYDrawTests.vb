Imports System.Drawing.Imaging
Imports System.IO
Imports Testapi.TY

''' <summary>TY helper modules for drawing and pictures: TYGDI, TYTS图色 (the screen is Xvfb's).</summary>
Public Class TYDrawTests
    <Fact>
    Public Sub GDI_draws_lines_shapes_a_table_and_text_and_converts_colours()
        ' The bitmap is cleared to white, so any coloured pixel checked below must come from the
        ' drawing calls.
        Using bmp As New Bitmap(200, 100), g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            画直线(g, Color.Red, 1, 0, 5, 199, 5)
            画矩形(g, 十六进制色值转Color("0000FF"), 1, 10, 20, 30, 30)
            画圆形(g, ARGB转Color(255, 0, 128, 0), 3, 50, 20, 30, 30)
            ' The table spans x 100 to 180 and y 20 to 60 with two columns, so the column divider
            ' falls at x 140.
            Dim table As New TYGDI.绘制表格 With {.画布 = g, .起始位置X = 100, .起始位置Y = 20, .表宽 = 80, .表高 = 40, .列数 = 2, .线条颜色 = Color.Black}
            table.绘制()
            文字输出(g, "字", Color.Black, "DejaVu Sans", 12, 0, 60)
            ' The red line runs along y 5 from x 0 to 199; the check samples its middle.
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(100, 5).ToArgb())
            ' The rectangle's left edge is at x 10 from y 20 to 50, so (10,35) lies on it, and the
            ' hex text "0000FF" gives pure blue.
            Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(10, 35).ToArgb())
            ' The circle's box starts at (50,20) and is 30 wide, so x 65 is its centre and y 21
            ' falls within the 3-pixel pen on its top.
            Assert.True(bmp.GetPixel(65, 21).G > bmp.GetPixel(65, 21).R) ' top of the circle
            ' The expected values show black inside the table at (120,40) and on the divider at
            ' (140,30), and gray on the left edge at x 100.
            Assert.Equal({Color.Black.ToArgb(), Color.Black.ToArgb(), Color.Gray.ToArgb()},
                         {bmp.GetPixel(120, 40).ToArgb(), bmp.GetPixel(140, 30).ToArgb(), bmp.GetPixel(100, 30).ToArgb()})
            ' The index i walks the 20x20 block below (0,60) row by row (i Mod 20, 60 + i \ 20)
            ' looking for one dark pixel of the glyph.
            Assert.Contains(Enumerable.Range(0, 400), Function(i) bmp.GetPixel(i Mod 20, 60 + i \ 20).R < 128)
            ' The size comes back as "width,height" text; two glyphs side by side must be wider
            ' than they are tall.
            Dim size = 计算字符串所需大小(g, New Font("DejaVu Sans", 12), "字字").Split(","c)
            Assert.True(CSng(size(0)) > CSng(size(1)))
        End Using
        ' The colour round-trips to the text "A,R,G,B".
        Assert.Equal("255,0,128,0", Color转ARGB(ARGB转Color(255, 0, 128, 0)))
    End Sub

    <Fact>
    Public Sub Bitmap_pixels_colour_text_base64_and_resizing()
        ' A unique temp folder per run keeps the saved pictures of parallel or repeated runs
        ' apart.
        Dim dir = Path.Combine(Path.GetTempPath(), "ty-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Using bmp As New Bitmap(20, 10)
            Graphics.FromImage(bmp).Clear(Color.White)
            改变图片指定位置的颜色(bmp, 3, 4, Color.FromArgb(255, 128, 0))
            Dim r, g, b, x, y As Integer
            Assert.True(获取图片中指定点的颜色(bmp, 3, 4, r, g, b))
            Assert.Equal({255, 128, 0}, {r, g, b})
            ' The orange pixel at (3,4) is the only non-white pixel, so the search can only stop
            ' there.
            Assert.True(查找图片中的颜色(bmp, RBG转十六进制值(255, 128, 0), x, y)) ' BBGGRR text "80FF"
            Assert.Equal({3, 4}, {x, y})
            ' The base64 round trip comes back as a JPEG of the same size as the source.
            Using copy = String转Image(Image转String(bmp))
                Assert.Equal(ImageFormat.Jpeg.Guid, copy.RawFormat.Guid)
                Assert.Equal(bmp.Size, copy.Size)
            End Using
            Using noise As New Bitmap(400, 400) ' its JPEG, over 64 KB, is written in parts
                ' The fixed seed makes the noise, and so the JPEG size, the same on every run.
                Dim random As New Random(7)
                For i = 0 To 159999
                    noise.SetPixel(i Mod 400, i \ 400, Color.FromArgb(random.Next(256), random.Next(256), random.Next(256)))
                Next
                Dim jpeg = Convert.FromBase64String(Image转String(noise))
                ' A JPEG ending in FF D9 shows every part of the large output reached the base64
                ' text, not only the first.
                Assert.Equal(New Byte() {&HFF, &HD9}, jpeg.Skip(jpeg.Length - 2)) ' ends at JPEG's end marker
            End Using
            bmp.Save(Path.Combine(dir, "a.png"), ImageFormat.Png)
            改变图片大小EX(bmp, 7, 9, Path.Combine(dir, "ex.png"))
        End Using
        图片缩放(Path.Combine(dir, "a.png"), 0.5, Path.Combine(dir, "half.png"))
        改变图片大小(Path.Combine(dir, "a.png"), 40, 30, Path.Combine(dir, "big.png"))
        ' Half of 20x10 is 10x5, while the other two files take the exact sizes asked for.
        Assert.Equal({New Size(10, 5), New Size(40, 30), New Size(7, 9)},
                     {"half", "big", "ex"}.Select(Function(n) 读取图片(Path.Combine(dir, n & ".png")).Size))
        ' The hex text "0080FF" yields bytes 255, 128, 0, the reverse of its written order.
        Assert.Equal(New Byte() {255, 128, 0}, 十六进制转RGB("0080FF"))
        ' 300 does not fit a byte and wraps to 300 - 256 = 44.
        Assert.Equal(CByte(44), 整数转字节(300))
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub Template_and_colour_search_over_a_captured_screen_area()
        Dim dir = Path.Combine(Path.GetTempPath(), "ty-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' The green channel of the template stays below 100, so no template pixel can equal
        ' 00FF00.
        Dim random As New Random(7), template As New Bitmap(20, 20, PixelFormat.Format24bppRgb)
        For i = 0 To 399
            template.SetPixel(i Mod 20, i \ 20, Color.FromArgb(random.Next(256), random.Next(100), random.Next(256)))
        Next
        template.Save(Path.Combine(dir, "t.png"), ImageFormat.Png)
        ' The picture holds the template twice, at (30,40) and (120,70).
        Dim picture As New Bitmap(200, 120)
        Using g = Graphics.FromImage(picture)
            g.Clear(Color.White)
            g.DrawImage(template, 30, 40)
            g.DrawImage(template, 120, 70)
            g.FillRectangle(Brushes.Lime, 150, 10, 4, 3) ' 00FF00, the only colour with green above 100
        End Using
        ' The borderless window sits at screen (1000,800) with a client area the size of the
        ' picture, so screen coordinates are picture coordinates plus (1000,800).
        Using form As New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.Manual,
                                     .Location = New Point(1000, 800), .ClientSize = New Size(200, 120), .BackgroundImage = picture, .ShowInTaskbar = False}
            form.Show()
            ' The window paints asynchronously: messages are pumped until all 4x3 = 12 lime pixels
            ' show on screen, or five seconds pass.
            Dim until = Now.AddSeconds(5)
            Do
                Application.DoEvents()
            Loop Until 统计区域颜色数量(1000, 800, 1200, 920, "00FF00") = 12 OrElse Now > until
            Dim x, y As Integer
            Assert.True(区域找图(1000, 800, 1200, 920, Path.Combine(dir, "t.png"), x, y))
            ' The first match is the copy at picture (30,40), which is (1030,840) on screen.
            Assert.Equal({1030, 840}, {x, y})
            ' Both copies are found at similarity 0.95.
            Assert.Equal(2, 区域查找图片数量(1000, 800, 1200, 920, Path.Combine(dir, "t.png"), 0.95))
            Assert.True(区域找色EX(1000, 800, 1200, 920, "00FF00", x, y, "000000"))
            ' The lime rectangle's top-left corner (150,10) is (1150,810) on screen.
            Assert.Equal({1150, 810}, {x, y})
            Assert.Equal(12, 统计区域颜色数量(1000, 800, 1200, 920, "00FF00"))
        End Using
        Directory.Delete(dir, True)
    End Sub
End Class

Imports ZENRILIN
Imports ZENRILIN.神扩展.神扩展

Public Class ZenGraphicsTests
    ''' <summary>J12: a red picture turned grey has equal red, green and blue.</summary>
    <Fact>
    Public Sub GreyPictureHasEqualChannels()
        Using src As New Bitmap(4, 4)
            Using g = Graphics.FromImage(src)
                g.Clear(Color.Red)
            End Using
            Using grey = src.灰度()
                Dim c = grey.GetPixel(2, 2)
                Assert.True(c.R = c.G AndAlso c.G = c.B AndAlso c.R > 0, c.ToString())
            End Using
        End Using
    End Sub

    ''' <summary>J12: the Image forms of 灰度 and 染色 give the changed copy and leave the picture as it was.</summary>
    <Fact>
    Public Sub ImageGreyAndTintGiveChangedCopy()
        Using src As New Bitmap(4, 4)
            Using g = Graphics.FromImage(src)
                g.Clear(Color.Red)
            End Using
            Dim img As Image = src
            Assert.Equal(Color.FromArgb(85, 85, 85).ToArgb(), CType(img.灰度(), Bitmap).GetPixel(1, 1).ToArgb())
            Assert.Equal(Color.Blue.ToArgb(), CType(img.染色(Color.Blue, 图形图像.染色模式.覆盖, 1.0F), Bitmap).GetPixel(1, 1).ToArgb())
            Assert.Equal(Color.Red.ToArgb(), src.GetPixel(1, 1).ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' J12: 灰度 and 染色 of a 24-bit picture (as a JPEG loads) read its colours, also past the first row
    ''' when rows carry padding (width 5): (30,59,89) gives 59.
    ''' </summary>
    <Fact>
    Public Sub GreyOf24BitPictureReadsItsColours()
        Using src As New Bitmap(5, 4, Imaging.PixelFormat.Format24bppRgb)
            Using g = Graphics.FromImage(src)
                g.Clear(Color.FromArgb(30, 59, 89))
            End Using
            Assert.Equal(Color.FromArgb(59, 59, 59).ToArgb(), CType(CType(src, Image).灰度(), Bitmap).GetPixel(0, 1).ToArgb())
            Assert.Equal(Color.Blue.ToArgb(), CType(CType(src, Image).染色(Color.Blue, 图形图像.染色模式.覆盖, 1.0F), Bitmap).GetPixel(0, 1).ToArgb())
        End Using
    End Sub

    ''' <summary>J12: 非透明区域的Region和GraphicsPath of a picture wider than high covers its opaque pixel only.</summary>
    <Fact>
    Public Sub OpaqueRegionCoversTheOpaquePixel()
        Using src As New Bitmap(4, 2)
            src.SetPixel(3, 0, Color.Red)
            Dim 区域 = CType(非透明区域的Region和GraphicsPath(src)._primaryResource, Region)
            Assert.True(区域.IsVisible(New Point(3, 0)))
            Assert.False(区域.IsVisible(New Point(0, 1)))
        End Using
    End Sub

    ''' <summary>J12: 投影 puts a dark, partly transparent shadow at the offset and keeps the picture on top.</summary>
    <Fact>
    Public Sub ShadowFallsAtTheOffsetUnderThePicture()
        Dim bmp As New Bitmap(40, 40)
        Using g = Graphics.FromImage(bmp)
            g.FillRectangle(Brushes.Red, 5, 5, 12, 12)
        End Using
        图形图像.投影(bmp, 4, 25, New Point(8, 8))
        Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(8, 8).ToArgb())
        Dim shadow = bmp.GetPixel(22, 22)
        Assert.True(shadow.A > 0 AndAlso shadow.A < 255 AndAlso shadow.R < 60, shadow.ToString())
        Assert.Equal(0, bmp.GetPixel(38, 2).A)
        bmp.Dispose()
    End Sub

    ''' <summary>J12: 获取缩放指定范围的居中图像 shrinks 300x200 into 200x100 by the smaller ratio: 150x100 centred, nothing cut off.</summary>
    <Fact>
    Public Sub ScaledCentredPictureFitsTheBox()
        Using src As New Bitmap(300, 200)
            Using g = Graphics.FromImage(src)
                g.Clear(Color.Red)
            End Using
            Using result = 图形图像.获取缩放指定范围的居中图像(src, 200, 100)
                Assert.Equal(0, result.GetPixel(10, 50).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), result.GetPixel(100, 50).ToArgb())
            End Using
        End Using
    End Sub

    ''' <summary>J12: 对比相似度 of a 24-bit picture and a 32-bit one of the same colour is 1.</summary>
    <Fact>
    Public Sub SimilarityOf24And32BitPicturesOfOneColourIsOne()
        Using a As New Bitmap(10, 10, Imaging.PixelFormat.Format24bppRgb), b As New Bitmap(10, 10)
            Using g = Graphics.FromImage(a)
                g.Clear(Color.FromArgb(30, 20, 10))
            End Using
            Using g = Graphics.FromImage(b)
                g.Clear(Color.FromArgb(30, 20, 10))
            End Using
            Assert.Equal(1.0F, 图形图像.对比相似度(a, b, 0))
        End Using
    End Sub

    ''' <summary>J12: 获取天气图像 gives the icon of the longest weather name the text contains, none for other text.</summary>
    <Fact>
    Public Sub WeatherIconOfTheNameTheTextContains()
        Assert.Same(图形图像.天气图.获取天气图像("雨"), 图形图像.天气图.获取天气图像("大雨"))
        Assert.NotSame(图形图像.天气图.获取天气图像("雨"), 图形图像.天气图.获取天气图像("雨夹雪"))
        Assert.Null(图形图像.天气图.获取天气图像("xyz"))
    End Sub

    ''' <summary>
    ''' J13's renderer (CT图形图像.彩色文字图像): 绘制到Graphic parses the text, draws it in the given colour
    ''' and records the size it used.
    ''' </summary>
    <Fact>
    Public Sub ColouredTextDrawsPlainTextInItsColour()
        Dim img As New CT图形图像.彩色文字图像()
        Using bmp As New Bitmap(200, 40), g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            img.绘制到Graphic(g, New Rectangle(0, 0, 200, 40), "Hello", Color.Red, True, False)
            Assert.Equal("Hello", img.显示文本)
            Assert.Equal(200, img.上次绘制总尺寸.Width)
            Assert.True(img.上次绘制总尺寸.Height > 0)
            Dim red = Enumerable.Range(0, 200 * 40).Select(Function(i) bmp.GetPixel(i Mod 200, i \ 200)).
                Count(Function(c) c.R > 200 AndAlso c.G < 100 AndAlso c.B < 100)
            Assert.True(red > 10, "no red text drawn")
        End Using
    End Sub
End Class

Imports ZENRILIN

Public Class ZenBNineSliceTests
    ''' <summary>九宫格拼图 keeps the four corners at their size and stretches the middle to the target size.</summary>
    <Fact>
    Public Sub NineSliceKeepsCornersAndStretchesMiddle()
        Using src As New Bitmap(12, 12)
            Using g = Graphics.FromImage(src)
                g.Clear(Color.Lime)
                g.FillRectangle(Brushes.Red, 0, 0, 4, 4)
                g.FillRectangle(Brushes.Blue, 8, 8, 4, 4)
            End Using
            Using result = 图形图像.九宫格拼图(src, New Size(40, 30), New 图形图像.切割边距(4, 4, 4, 4))
                Assert.Equal(New Size(40, 30), result.Size)
                Assert.Equal(Color.Red.ToArgb(), result.GetPixel(1, 1).ToArgb())
                Assert.Equal(Color.Lime.ToArgb(), result.GetPixel(20, 15).ToArgb())
                ' The bottom-right corner fills the last 4x4 pixels, up to the edge.
                Assert.Equal(Color.Blue.ToArgb(), result.GetPixel(36, 26).ToArgb())
            End Using
        End Using
    End Sub

    ''' <summary>九宫格拼图 and the copy in CT图形图像 paint the target up to its last column and row.</summary>
    <Fact>
    Public Sub NineSliceFillsTheLastColumnAndRow()
        Using src As New Bitmap(12, 12)
            Using g = Graphics.FromImage(src)
                g.Clear(Color.Lime)
            End Using
            Using result = 图形图像.九宫格拼图(src, New Size(40, 30), New 图形图像.切割边距(4, 4, 4, 4)),
                  copy = CT图形图像.DrawNineSlice(src, New Size(40, 30), New 图形图像.切割边距(4, 4, 4, 4))
                Assert.Equal(Color.Lime.ToArgb(), result.GetPixel(39, 29).ToArgb())
                Assert.Equal(Color.Lime.ToArgb(), copy.GetPixel(39, 29).ToArgb())
            End Using
        End Using
    End Sub
End Class

' Sets the Windows desktop wallpaper through a user32 call, and builds nine-slice scaled bitmaps.
' The nine-slice routine copies the four corners of the source at their original size. It
' stretches the top and bottom edges horizontally, the left and right edges vertically, and the
' centre in both directions, using the margins in 切割边距.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Public Class 图形图像
#Region "设置桌面壁纸"
    ''' <summary>
    ''' Auto lets the runtime choose ANSI or Unicode marshalling for the path string. The Boolean
    ''' result depends only on comparing the API's integer return with zero.
    ''' </summary>
    Private Declare Auto Function SystemParametersInfo Lib "user32" (ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As String, ByVal fuWinIni As Integer) As Integer
    ''' <summary>
    ''' 设置桌面壁纸
    ''' </summary>
    ''' <param name="壁纸文件路径">新壁纸存放路径</param>
    ''' <returns></returns>
    Public Shared Function 设置桌面壁纸(ByVal 壁纸文件路径 As String) As Boolean
        ' Any exception, such as a failure to load user32 or the entry point, is reported as
        ' False.
        Try
            Return SystemParametersInfo(20, 0, 壁纸文件路径, 2) = 0
        Catch ex As Exception
            Return False

        End Try
    End Function
#End Region
#Region "九宫格拼图"

    ''' <summary>
    ''' 九宫格拼图
    ''' </summary>
    ''' <param name="原图">原图</param>
    ''' <param name="目标图尺寸">目标图像尺寸</param>
    ''' <param name="_边距">边距</param>
    ''' <returns></returns>
    Public Shared Function 九宫格拼图(ByVal 原图 As Bitmap, ByVal 目标图尺寸 As Size, ByVal _边距 As ZENRILIN.图形图像.切割边距) As Bitmap
        Try
            ' A missing source yields a blank 1×1 bitmap rather than Nothing, so callers must
            ' handle two different failure results.
            If 原图 Is Nothing Then
                Return New Bitmap(1, 1)
            Else
                ' Each middle width is the target or source size minus both margins. This assumes
                ' the margins fit inside both images. Example: source 100×100, margins 10, target
                ' 300×200. The centre then maps 80×80 source pixels onto 280×180, and the top edge
                ' maps 80×10 onto 280×10.
                Dim bit As New Bitmap(目标图尺寸.Width, 目标图尺寸.Height)
                Dim G As Graphics

                Try


                    G = Graphics.FromImage(bit)

                    G.SetClip(New Rectangle(0, 0, 目标图尺寸.Width, 目标图尺寸.Height))

                    G.SmoothingMode = SmoothingMode.HighQuality
                    '左上
                    G.DrawImage(原图, New Rectangle(0, 0, _边距.Left, _边距.Top), New Rectangle(0, 0, _边距.Left, _边距.Top), GraphicsUnit.Pixel)

                    '右上
                    G.DrawImage(原图, New Rectangle(目标图尺寸.Width - _边距.Right, 0, _边距.Right, _边距.Top), New Rectangle(原图.Width - _边距.Right, 0, _边距.Right, _边距.Top), GraphicsUnit.Pixel)

                    '左下
                    G.DrawImage(原图, New Rectangle(0, 目标图尺寸.Height - _边距.Bottom, _边距.Left, _边距.Bottom), New Rectangle(0, 原图.Height - _边距.Bottom, _边距.Left, _边距.Bottom), GraphicsUnit.Pixel)

                    '中间
                    G.DrawImage(原图, New Rectangle(_边距.Left, _边距.Top, 目标图尺寸.Width - _边距.Left - _边距.Right, 目标图尺寸.Height - _边距.Top - _边距.Bottom), New Rectangle(_边距.Left, _边距.Top, 原图.Width - _边距.Left - _边距.Right, 原图.Height - _边距.Top - _边距.Bottom), GraphicsUnit.Pixel)

                    '右下
                    G.DrawImage(原图, New Rectangle(目标图尺寸.Width - _边距.Right, 目标图尺寸.Height - _边距.Bottom, _边距.Right, _边距.Bottom), New Rectangle(原图.Width - _边距.Right, 原图.Height - _边距.Bottom, _边距.Right, _边距.Bottom), GraphicsUnit.Pixel)

                    '上中
                    G.DrawImage(原图, New Rectangle(_边距.Left, 0, 目标图尺寸.Width - _边距.Left - _边距.Right, _边距.Top), New Rectangle(_边距.Left, 0, 原图.Width - _边距.Left - _边距.Right, _边距.Top), GraphicsUnit.Pixel)
                    '下中
                    G.DrawImage(原图, New Rectangle(_边距.Left, 目标图尺寸.Height - _边距.Bottom, 目标图尺寸.Width - _边距.Left - _边距.Right, _边距.Bottom), New Rectangle(_边距.Left, 原图.Height - _边距.Bottom, 原图.Width - _边距.Left - _边距.Right, _边距.Bottom), GraphicsUnit.Pixel)

                    '左中
                    G.DrawImage(原图, New Rectangle(0, _边距.Top, _边距.Left, 目标图尺寸.Height - _边距.Bottom - _边距.Top), New Rectangle(0, _边距.Top, _边距.Left, 原图.Height - _边距.Bottom - _边距.Top), GraphicsUnit.Pixel)

                    '右中
                    G.DrawImage(原图, New Rectangle(目标图尺寸.Width - _边距.Right, _边距.Top, _边距.Right, 目标图尺寸.Height - _边距.Top - _边距.Bottom), New Rectangle(原图.Width - _边距.Right, _边距.Top, _边距.Right, 原图.Height - _边距.Top - _边距.Bottom), GraphicsUnit.Pixel)
                Finally
                    ' G is still Nothing if Graphics.FromImage threw, so it is checked before
                    ' Dispose.
                    If G IsNot Nothing Then G.Dispose()

                End Try
                Return bit
            End If
        Catch ex As Exception
            ' Any drawing or allocation exception returns Nothing instead of a partial bitmap.
            Return Nothing

        End Try
    End Function
#End Region
End Class
End Namespace

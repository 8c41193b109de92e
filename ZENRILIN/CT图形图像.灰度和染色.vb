' Converts a bitmap in place either to gray or to a blend with a tint colour. Both routines lock
' the whole bitmap as Format32bppArgb and copy its pixels into a byte array. They rewrite the
' blue, green and red bytes of each 4-byte pixel, then copy the array back and unlock. Alpha bytes
' are not touched.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Namespace ZENRILIN
Partial Class CT图形图像

    ''' <summary>
    ''' 将位图转换为灰度
    ''' </summary>
    ''' <param name="b">原位图，它将被直接修改不会创建副本</param>
    ''' <remarks></remarks>
    Friend Shared Sub ToGrayscale(ByRef b As Bitmap)
        ''局部变量
        Dim bmData As New BitmapData
        Dim pTotal As Integer
        Dim pOfs As Integer
        Dim pRng As Integer
        '定使加载器
        bmData = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        Dim DG(bmData.Stride * bmData.Height - 1) As Byte
        Marshal.Copy(bmData.Scan0, DG, 0, DG.Length)    '将内存数据拷贝字节组
        ' The 32-bit lock gives 4 bytes per pixel and rows with no padding, whatever b's format.
        pRng = bmData.Stride \ b.Width '每个像素的字节数
        '盲区处理
        Try
            ' pTotal is the offset of the last pixel. For a 2x2 image the buffer holds 16 bytes
            ' and pRng is 4, so the loop visits offsets 0, 4, 8 and 12.
            pTotal = DG.Length - pRng '获取长度
            For pOfs = 0 To pTotal Step pRng '数据项
                ' An error on one pixel is swallowed, and that pixel keeps its old bytes.
                Try
                    ' Each pixel is stored as blue, green, red, alpha. The gray level is the
                    ' integer mean of the first three, so 30, 60 and 90 give 60.
                    Dim t2c As Integer = DG(pOfs)
                    t2c += DG(pOfs + 1)
                    t2c += DG(pOfs + 2)
                    If t2c > 0 Then
                        t2c = t2c \ 3
                    End If
                    DG(pOfs) = CByte(t2c)
                    DG(pOfs + 1) = CByte(t2c)
                    DG(pOfs + 2) = CByte(t2c)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
            '外部数组溢出
        End Try
        ' The array is a copy, so edits reach the bitmap only through this write-back, which must
        ' come before UnlockBits.
        Marshal.Copy(DG, 0, bmData.Scan0, DG.Length)
        b.UnlockBits(bmData)
    End Sub

    ''' <summary>
    ''' 使用指定颜色为位图染色
    ''' </summary>
    ''' <param name="b">原位图，它将被直接修改不会创建副本</param>
    ''' <param name="e">要应用的，使用的颜色</param>
    ''' <param name="g">染色模式</param>
    ''' <param name="i">强度，范围是 0 到 1，数值越大效果越强</param>
    ''' <remarks></remarks>
    Friend Shared Sub Tint(ByRef b As Bitmap, e As Color, g As 染色模式, i As Single)
        ''局部变量
        Dim bmData As New BitmapData
        Dim 像素 As Color
        Dim pTotal As Integer
        Dim pOfs As Integer
        Dim pRng As Integer
        Dim 临时颜色R As Integer
        Dim 临时颜色G As Integer
        Dim 亮度 As Single
        '盲区处理
        Try
            ' The intensity is clamped to 0..1 and scales the tint. A colour of (200,100,50) at
            ' 0.5 becomes (100,50,25).
            Dim 强度 As Single = i
            If 强度 < 0 Then
                强度 = 0
            End If
            If 强度 > 1 Then
                强度 = 1
            End If
            像素 = Color.FromArgb(CInt(e.R * 强度), CInt(e.G * 强度), CInt(e.B * 强度))
            '定使加载器
            bmData = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
            Dim DG(bmData.Stride * bmData.Height - 1) As Byte
            Marshal.Copy(bmData.Scan0, DG, 0, DG.Length)   '从内存中分配
            pRng = bmData.Stride \ b.Width '每个像素的字节数
            pTotal = DG.Length - pRng '获取长度
            For pOfs = 0 To pTotal Step pRng
                Try
                    Dim 临时颜色B As Integer = DG(pOfs)
                    临时颜色G = DG(pOfs + 1)
                    临时颜色R = DG(pOfs + 2)
                    Select Case g
                        ' 覆盖 replaces the colour bytes with the scaled tint.
                        Case 染色模式.覆盖
                            临时颜色B = 像素.B
                            临时颜色G = 像素.G
                            临时颜色R = 像素.R
                        ' 填充 scales the tint by the pixel's brightness, which is its channel sum
                        ' over 765. Bytes 255,255,0 give about 0.667, so a tint blue of 100
                        ' becomes 67.
                        Case 染色模式.填充
                            亮度 = CSng((临时颜色B + 临时颜色G + 临时颜色R) / 765)
                            临时颜色B = CInt(像素.B * 亮度)
                            临时颜色G = CInt(像素.G * 亮度)
                            临时颜色R = CInt(像素.R * 亮度)
                        ' 叠加 adds half of the scaled tint to each channel, and the result can pass
                        ' 255. For example, 240 + 100/2 = 290.
                        Case 染色模式.叠加
                            临时颜色B = CInt(临时颜色B + 像素.B / 2)
                            临时颜色G = CInt(临时颜色G + 像素.G / 2)
                            临时颜色R = CInt(临时颜色R + 像素.R / 2)
                    End Select

                    ' Clamping to 0..255 is needed because CByte throws on out-of-range values.
                    ' The per-pixel Catch would then leave that pixel unchanged.
                    If 临时颜色B < 0 Then
                        临时颜色B = 0
                    End If
                    If 临时颜色G < 0 Then
                        临时颜色G = 0
                    End If
                    If 临时颜色R < 0 Then
                        临时颜色R = 0
                    End If

                    If 临时颜色B > 255 Then
                        临时颜色B = 255
                    End If
                    If 临时颜色G > 255 Then
                        临时颜色G = 255
                    End If
                    If 临时颜色R > 255 Then
                        临时颜色R = 255
                    End If

                    DG(pOfs) = CByte(临时颜色B)
                    DG(pOfs + 1) = CByte(临时颜色G)
                    DG(pOfs + 2) = CByte(临时颜色R)
                Catch ex As Exception
                End Try
            Next
            Marshal.Copy(DG, 0, bmData.Scan0, DG.Length)
        Catch ex As Exception
            '外部数组溢出
        End Try
        ' This call sits outside the Try, so it still runs after a caught error.
        b.UnlockBits(bmData)
    End Sub
End Class
End Namespace

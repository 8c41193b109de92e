' Reads colours from the screen or from bitmaps, resizes and saves images, converts images to
' Base64 text and back, and searches a screen rectangle for a colour or for a smaller image. The
' screen searches start from 区域截图, which copies the rectangle into a Bitmap; they then lock it as
' 24bpp and copy the rows into a byte array, so each pixel's bytes sit in blue, green, red order.
' Colour strings pass through 十六进制转RGB, whose bytes(0) holds the rightmost hex pair, and the
' searches read that pair as red. So 色值 uses the BBGGRR layout that 获得指定点颜色 and RBG转十六进制值 produce.
' Searches return screen coordinates through ByRef arguments, set to -1 when nothing is found, and
' they catch their exceptions and report False or 0.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Namespace TY
Public Module TYTS图色

    ''' <summary>
    ''' These Win32 declarations are used only by 获得指定点颜色, and the handles are passed as Int32.
    ''' </summary>
    Private Declare Function GetDC Lib "user32" (ByVal hwnd As Int32) As Int32

    Private Declare Function GetPixel Lib "gdi32" (ByVal hdc As Int32, ByVal X As Int32, ByVal Y As Int32) As Int32

    Private Declare Function ReleaseDC Lib "user32" (ByVal hwnd As Int32, ByVal hdc As Int32) As Int32

    ''' <summary>
    ''' Changes the passed bitmap in place and returns that same object, so the caller gets no
    ''' separate copy. Coordinates outside the bitmap make SetPixel throw.
    ''' </summary>
    Public Function 改变图片指定位置的颜色(ByVal 图片 As Bitmap,
               ByVal x As Integer,
               ByVal y As Integer,
               ByVal 替换颜色 As Color) _
               As Bitmap

        图片.SetPixel(x, y, 替换颜色)
        Return 图片
    End Function

    Public Sub 图片缩放(ByVal 原图片路径 As String,
             ByVal 缩放比例 As Single,
             ByVal 保存路径 As String)
        ' Bitmap.FromFile keeps the source file locked until the image is disposed. Disposing 原图片
        ' before Save lets 保存路径 name the same file as 原图片路径.
        Dim 原图片 As Bitmap = Bitmap.FromFile(原图片路径)
        ' VB narrows the Single product to Integer by rounding halves to even. A 101-pixel width
        ' at 0.5 gives 50.5 and becomes 50, while 103 × 0.5 = 51.5 becomes 52. A factor that
        ' yields 0 makes the Bitmap constructor throw.
        Dim 指定宽度 As Integer = 原图片.Width * 缩放比例
        Dim 指定高度 As Integer = 原图片.Height * 缩放比例
        ' The Bitmap(Image, width, height) constructor draws a scaled copy, so the new image no
        ' longer needs 原图片 once it is built.
        Dim 新图片 As New Bitmap(原图片, _
                                 指定宽度, _
                                 指定高度)
        原图片.Dispose()
        新图片.Save(保存路径)
        新图片.Dispose()
    End Sub

    ''' <summary>
    ''' Follows the same flow as 图片缩放 but takes absolute pixel sizes. The source is disposed before
    ''' saving for the same file-lock reason.
    ''' </summary>
    Public Sub 改变图片大小(ByVal 原图片路径 As String,
               ByVal 指定宽度像数 As Integer,
               ByVal 指定高度像数 As Integer,
               ByVal 保存路径 As String)
        Dim 原图片 As Bitmap = Bitmap.FromFile(原图片路径)
        Dim 新图片 As New Bitmap(原图片, _
                                 指定宽度像数, _
                                 指定高度像数)
        原图片.Dispose()
        新图片.Save(保存路径)
        新图片.Dispose()
    End Sub

    ''' <summary>
    ''' Works on an image already in memory and leaves it open for the caller. The whole source is
    ''' stretched onto the whole new 32bpp ARGB bitmap, so the aspect ratio follows the given sizes.
    ''' </summary>
    Public Sub 改变图片大小EX(ByVal 图片 As Image,
               ByVal 指定宽度像数 As Integer,
               ByVal 指定高度像数 As Integer,
               ByVal 保存路径 As String)
        Dim 新图片 As New Bitmap(指定宽度像数, 指定高度像数)
        Using g As Graphics = Graphics.FromImage(新图片)
            g.DrawImage(图片, _
                        New Rectangle(0, 0, 新图片.Width, 新图片.Height), _
                        New Rectangle(0, 0, 图片.Width, 图片.Height), _
                        GraphicsUnit.Pixel)
        End Using
        新图片.Save(保存路径)
        新图片.Dispose()
    End Sub

    ''' <summary>
    ''' Encodes the image as JPEG and then as Base64, so a round trip through String转Image is lossy:
    ''' pixels come back close to the originals but not always equal, and any alpha channel is
    ''' dropped.
    ''' </summary>
    Public Function Image转String(ByVal Img图片 As Image) _
    As String

        Dim ms As New MemoryStream()
        Img图片.Save(ms, _
                     System.Drawing.Imaging.ImageFormat.Jpeg)

        Dim bytes() As Byte = ms.ToArray()
        Dim text1 As String = Convert.ToBase64String(bytes)
        ms.Close()
        Return text1

    End Function

    Public Function String转Image(ByVal 字符串 As String) _
    As Image
        ' Text that is not valid Base64 makes Convert.FromBase64String throw a FormatException.
        Dim bytes() As Byte = Convert.FromBase64String(字符串)
        Dim ms As New MemoryStream(bytes)
        ' The stream stays open for the image's lifetime, as GDI+ requires.
        Return Image.FromStream(ms)
    End Function

    ''' <summary>
    ''' VB's RGB packs the colour as R + G × 256 + B × 65536, so the hex text reads blue, green, red
    ''' from the left and drops leading zeros. R=255, G=0, B=0 gives FF, while R=0, G=0, B=255 gives
    ''' FF0000. Passing the result to 十六进制转RGB puts R back into bytes(0).
    ''' </summary>
    Public Function RBG转十六进制值(ByVal R As Integer,
             ByVal G As Integer,
             ByVal B As Integer) _
             As String

        RBG转十六进制值 = Hex$(RGB(R, G, B))

    End Function

    ''' <summary>
    ''' Splits the parsed value into its three low-order bytes, lowest first. For example, 1E90FF is
    ''' 2003199, which gives bytes(0)=255, bytes(1)=144 and bytes(2)=30. Callers read bytes(0) as
    ''' red. The input is expected to have at most six hex digits, because bytes(2) takes everything
    ''' above the low 16 bits.
    ''' </summary>
    Public Function 十六进制转RGB(ByVal 十六进制值 As String) _
    As Byte()

        Dim 十进制值 As Long
        十进制值 = CLng("&h" & 十六进制值)

        Dim bytes(2) As Byte
        bytes(0) = (十进制值 Mod 256)
        bytes(1) = ((十进制值 Mod 65536) \ 256)
        bytes(2) = ((十进制值 \ 65536))

        Return bytes
    End Function


    ''' <summary>
    ''' Reads one pixel from the screen device context. GDI returns a COLORREF laid out as
    ''' 0x00BBGGRR, so the text is blue, green, red from the left. Padding and then Right$ keep
    ''' exactly six digits, so a pure red 0xFF becomes 0000FF.
    ''' </summary>
    Public Function 获得指定点颜色(ByVal X As Integer, ByVal Y As Integer) As String

        Dim hdc As Int32 = GetDC(0)
        Dim pcol As Int32 = GetPixel(hdc, X, Y)
        ' The DC from GetDC(0) is handed back with the same window handle, so each call leaves no
        ' screen DC held.
        ReleaseDC(0, hdc)

        ' GetPixel reports failure as CLR_INVALID, which is -1 as an Int32, and its hex FFFFFFFF
        ' is cut here to FFFFFF.
        Return Right$("000000" & Hex$(pcol), 6)
    End Function

    ''' <summary>
    ''' Scans every pixel with Bitmap.GetPixel, from the top row down and left to right within a
    ''' row. It returns the first pixel whose channels are each within tolerance, in the image's own
    ''' coordinates. Any exception is swallowed and reported as False with -1, -1, including 图片 not
    ''' being a Bitmap, a bad 色值, or 偏色 shorter than six characters.
    ''' </summary>
    Public Function 查找图片中的颜色(ByVal 图片 As Image,
            ByVal 色值 As String,
            ByRef 返回X As Integer,
            ByRef 返回Y As Integer,
            Optional ByVal 偏色 As String = "000000") As Boolean

        返回X = -1
        返回Y = -1
        Try
            Dim bmp As Bitmap = 图片
            Dim bytes() As Byte = 十六进制转RGB(色值)

            Dim lngR As Integer
            Dim lngG As Integer
            Dim lngB As Integer

            ' Each two-character piece of 偏色 is converted to Integer as a decimal number, not as
            ' hex. The pieces are red, green, blue in order, so 050510 allows ±5 on red and green
            ' and ±10 on blue. A piece with letters such as 0A fails to convert and ends in the
            ' Catch.
            lngR = Mid(偏色, 1, 2)
            lngG = Mid(偏色, 3, 2)
            lngB = Mid(偏色, 5, 2)

            For y As Integer = 0 To bmp.Height - 1
                For x As Integer = 0 To bmp.Width - 1
                    Dim col As Color = bmp.GetPixel(x, y)

                    ' col.R is compared with bytes(0), so the rightmost pair of 色值 is red. The
                    ' tolerance test is inclusive.
                    If Math.Abs(CInt(col.R) - bytes(0)) <= lngR And _
                       Math.Abs(CInt(col.G) - bytes(1)) <= lngG And _
                       Math.Abs(CInt(col.B) - bytes(2)) <= lngB Then
                        返回X = x
                        返回Y = y
                        Return True
                    End If
                Next
            Next
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns False when 图片 is not a Bitmap or when X, Y lie outside it. On failure the ByRef
    ''' outputs keep the caller's values, because they are assigned only after GetPixel succeeds.
    ''' </summary>
    Public Function 获取图片中指定点的颜色(ByVal 图片 As Image,
                        ByVal X As Integer,
                        ByVal Y As Integer,
                        ByRef 返回R As Integer,
                        ByRef 返回G As Integer,
                        ByRef 返回B As Integer) As Boolean
        Try
            Dim bmp As Bitmap = 图片
            Dim col As Color = bmp.GetPixel(X, Y)
            返回R = col.R
            返回G = col.G
            返回B = col.B
            Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Takes the first byte that BitConverter produces, which on little-endian x86 and x64 is the
    ''' low-order byte. So 300 gives 44 and -1 gives 255, with no range check.
    ''' </summary>
    Public Function 整数转字节(ByVal i As Integer) As Byte
        Return BitConverter.GetBytes(i)(0)
    End Function


    ''' <summary>
    ''' Copies the screen from (X1, Y1) up to, but not including, (X2, Y2) into a new 32bpp bitmap
    ''' that the caller must dispose; 10, 20, 110, 70 gives a 100 × 50 image. X2 ≤ X1 or Y2 ≤ Y1
    ''' makes the Bitmap constructor throw, so 区域找图 and 区域找色EX reject such bounds before calling.
    ''' </summary>
    Public Function 区域截图(ByVal X1 As Integer,
             ByVal Y1 As Integer,
             ByVal X2 As Integer,
             ByVal Y2 As Integer) _
             As Bitmap
        Dim img As New Bitmap(X2 - X1, Y2 - Y1)
        Dim g As Graphics = Graphics.FromImage(img)
        g.CopyFromScreen(X1,
                         Y1,
                         0,
                         0,
                         New Size(X2 - X1,
                                  Y2 - Y1)) ' 截图(区域内图片)
        g.Dispose()
        Return img
    End Function

    ''' <summary>
    ''' Turns any exception from Save, such as one caused by a missing folder or a locked file, into
    ''' False.
    ''' </summary>
    Public Function 保存Image图片到硬盘(ByVal Image图片 As Image,
               ByVal 保存路径 As String) As Boolean
        Try
            Image图片.Save(保存路径)
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The returned Bitmap keeps the file at 路径 locked until it is disposed.
    ''' </summary>
    Public Function 读取图片(ByVal 路径 As String) As Bitmap
        Return New Bitmap(路径)
    End Function

    ''' <summary>
    ''' Captures the rectangle, loads the small image from the path 小图, and slides it over every
    ''' top-left offset, rows outer and columns inner, until a placement passes. 返回X and 返回Y receive
    ''' that offset plus X1, Y1. Both images are copied into [channel, column, row] arrays where
    ''' channel 0 is blue, 1 is green and 2 is red. A channel mismatches when its difference is at
    ''' least 容差, so with the default 容差 of 1 only identical values pass. Exceptions are swallowed,
    ''' and the Finally disposes both bitmaps.
    ''' </summary>
    Public Function 区域找图(ByVal X1 As Integer,
             ByVal Y1 As Integer,
             ByVal X2 As Integer,
             ByVal Y2 As Integer,
             ByVal 小图 As String,
             ByRef 返回X As Integer,
             ByRef 返回Y As Integer,
             Optional ByVal 相似度 As Double = 0.95,
             Optional ByVal 容差 As Integer = 1,
             Optional ByVal 透明色标记 As Boolean = False,
             Optional ByVal r As Integer = 0,
             Optional ByVal g As Integer = 0,
             Optional ByVal b As Integer = 0) _
             As Boolean

        Dim bln成功 As Boolean = False
        Dim arrTempA() As Byte
        Dim arrTempB() As Byte
        Dim lngB_Width As Integer
        Dim lngB_Height As Integer
        Dim lngB_Position As Integer
        Dim lngA_Position As Integer
        Dim I_bmpA_Width As Integer
        Dim I_bmpB_Width As Integer

        Dim W_PositionA As Integer
        Dim W_PositionA_Start As Integer
        Dim W_PositionA_Width As Integer
        Dim I_LastX As Integer
        Dim W_PositionB As Integer
        Dim 失败数 As Integer

        Dim W_ChildX As Integer
        Dim W_ChildY As Integer
        Dim W_ChildW As Integer
        Dim W_ChildH As Integer

        Dim b_result As Boolean = False '我们的标志变量,用于在完成效果时跳出循环
        Dim 允许失败数 As Integer

        返回X = -1
        返回Y = -1

        ' Rejects rectangles that 区域截图 cannot build. At this point the function value is False and
        ' the outputs are already -1.
        If X1 < 0 Or Y1 < 0 Or X2 <= X1 Or Y2 <= Y1 Then
            Exit Function
        End If

        Dim bmpA As Bitmap = 区域截图(X1, Y1, X2, Y2)
        Dim bmpB As Bitmap = Nothing

        ' 相似度 is clamped into the range 0.8 to 1, so 0.5 becomes 0.8 and 1.2 becomes 1.
        If 相似度 > 1 Then '判断相似度的值
            相似度 = 1
        End If

        If 相似度 < 0.8 Then
            相似度 = 0.8
        End If
        Try
            bmpB = New Bitmap(小图)
            ' If the small image is larger than the capture in either direction, the search is
            ' skipped and the result stays False with -1, -1.
            If bmpA.Height >= bmpB.Height And bmpA.Width >= bmpB.Width Then

                ' LockBits with Format24bppRgb converts the capture to three bytes per pixel in
                ' blue, green, red order. Each row takes Stride bytes, rounded up to a multiple of
                ' four, so padding bytes can follow a row's last pixel.
                Dim bmpDataA As BitmapData = _
                        bmpA.LockBits(New Rectangle(0, 0, _
                                                    bmpA.Width, _
                                                    bmpA.Height), _
                                                    ImageLockMode.ReadOnly, _
                                                    PixelFormat.Format24bppRgb)

                I_bmpA_Width = bmpDataA.Stride
                Dim bmpStartA As IntPtr = bmpDataA.Scan0
                ' The buffer covers Height × Stride bytes, padding included. lngA_Last is the last
                ' index, hence the +1 in the copy length.
                Dim lngA_Last As Integer = bmpA.Height * _
                                            I_bmpA_Width - 1
                ReDim arrTempA(lngA_Last)
                System.Runtime.InteropServices.Marshal.Copy _
                            (bmpStartA, _
                             arrTempA, _
                             0, _
                             lngA_Last + 1)
                ' The bits can be unlocked right after the copy because all later reads use
                ' arrTempA.
                bmpA.UnlockBits(bmpDataA)

                Dim bmpDataB As BitmapData = _
                        bmpB.LockBits(New Rectangle(0, 0, _
                                                    bmpB.Width, _
                                                    bmpB.Height), _
                                                    ImageLockMode.ReadOnly, _
                                                    PixelFormat.Format24bppRgb)
                I_bmpB_Width = bmpDataB.Stride

                Dim bmpStartB As IntPtr = bmpDataB.Scan0
                ' lngB_Last also sets the failure budget when there is no transparency colour. A
                ' 20 × 10 small image has a stride of 60, so lngB_Last is 599, and at 相似度 0.95 the
                ' budget is Int(599 × 0.05) = 29, while 19 × 9 = 171 pixels are compared.
                Dim lngB_Last As Integer = bmpB.Height * _
                                            I_bmpB_Width - 1
                ReDim arrTempB(lngB_Last)
                System.Runtime.InteropServices.Marshal.Copy _
                            (bmpStartB, _
                             arrTempB, _
                             0, _
                             lngB_Last + 1)
                bmpB.UnlockBits(bmpDataB)

                ' Each row starts at row × Stride and steps three bytes per pixel, which skips the
                ' stride padding. In a 99-pixel-wide capture the stride is 300, so pixel (2, 1)
                ' starts at 300 + 6 = 306.
                Dim arrData_A(2, bmpA.Width - 1, _
                              bmpA.Height - 1) As Byte
                Dim arrData_B(2, bmpB.Width - 1, _
                              bmpB.Height - 1) As Byte

                'Copying 24bit bitmap pixel 
                'color values into array
                For lngB_Height = 0 To bmpA.Height - 1
                    ' Here lngB_Height and lngB_Width index the rows and columns of the capture,
                    ' not of the small image.
                    W_PositionA_Start = lngB_Height * _
                                        I_bmpA_Width
                    '背景A行起始地址
                    W_PositionA_Width = lngB_Height * _
                                        (bmpA.Width)

                    For lngB_Width = 0 To bmpA.Width - 1

                        W_PositionA = W_PositionA_Start + _
                                      lngB_Width * 3
                        '背景A数据地址
                        W_PositionB = W_PositionA_Width + _
                                      lngB_Width
                        '背景A数据地址

                        arrData_A(0, lngB_Width, _
                                  lngB_Height) = arrTempA(W_PositionA)
                        arrData_A(1, lngB_Width, _
                                  lngB_Height) = arrTempA(W_PositionA + 1)
                        arrData_A(2, lngB_Width, _
                                  lngB_Height) = arrTempA(W_PositionA + 2)

                    Next
                Next

                ' Unpacks the small image the same way, using its own stride.
                For lngB_Height = 0 To bmpB.Height - 1

                    W_PositionA_Start = lngB_Height * I_bmpB_Width
                    '宏图行起始地址
                    W_PositionA_Width = lngB_Height * bmpB.Width
                    '宏图行起始地址

                    For lngB_Width = 0 To bmpB.Width - 1
                        W_PositionA = W_PositionA_Start + lngB_Width * 3
                        '宏图数据地址
                        W_PositionB = W_PositionA_Width + lngB_Width
                        '宏图数据地址

                        arrData_B(0, lngB_Width, lngB_Height) = arrTempB(W_PositionA)
                        arrData_B(1, lngB_Width, lngB_Height) = arrTempB(W_PositionA + 1)
                        arrData_B(2, lngB_Width, lngB_Height) = arrTempB(W_PositionA + 2)
                    Next
                Next

                ' With a transparency colour, the budget is based only on small-image pixels that
                ' differ from (r, g, b) by more than 容差 in some channel, because only those pixels
                ' are checked later. In these loops lngB_Width walks rows and lngB_Height walks
                ' columns, and both stop one short, so the small image's last row and last column
                ' are never compared.
                If 透明色标记 Then
                    允许失败数 = 0 '计算小图计算允许失败的次数
                    For lngB_Width = 0 To bmpB.Height - 2

                        For lngB_Height = 0 To bmpB.Width - 2

                            ' r is compared against channel 2 and b against channel 0, which
                            ' matches the blue-first byte order.
                            If Math.Abs(Int(arrData_B(2, lngB_Height, lngB_Width)) - r) <= 容差 And _
                               Math.Abs(Int(arrData_B(1, lngB_Height, lngB_Width)) - g) <= 容差 And _
                               Math.Abs(Int(arrData_B(0, lngB_Height, lngB_Width)) - b) <= 容差 Then
                            Else
                                允许失败数 += 1
                            End If
                        Next
                    Next
                    允许失败数 = Int(允许失败数 * (1 - 相似度))
                Else
                    允许失败数 = Int(lngB_Last * (1 - 相似度))
                End If

                ' The last top-left offset is (capture width − small width, capture height − small
                ' height), both inclusive, so two images of equal size are tried at exactly one
                ' offset.
                W_ChildW = bmpA.Height
                W_ChildH = bmpB.Height
                I_LastX = bmpA.Width
                lngB_Position = bmpB.Width
                W_ChildX = 0 '记录大图起始坐标
                W_ChildY = 0
                W_ChildW -= W_ChildH '记录末坐标
                I_LastX -= lngB_Position
                ' lngA_Position is the candidate top row, and W_PositionA in the inner loop is the
                ' candidate left column.
                For lngA_Position = W_ChildY To W_ChildW
                    ' Calling DoEvents once per row keeps the calling Windows Forms thread
                    ' processing messages, so UI events can run in the middle of this search.
                    Application.DoEvents() '响应其他现场
                    If b_result = True Then
                        Exit For
                    End If

                    For W_PositionA = W_ChildX To I_LastX
                        失败数 = 0
                        If b_result = True Then '根据效果跳出以上两层循环
                            Exit For
                        End If

                        For lngB_Width = 0 To bmpB.Height - 2

                            For lngB_Height = 0 To bmpB.Width - 2

                                ' In exact mode the first mismatching pixel rejects the offset at
                                ' once. This mode applies when 相似度 is 1 or when the budget rounds
                                ' down to 0.
                                If 相似度 = 1 Or 允许失败数 = 0 Then
                                    If 透明色标记 Then
                                        ' Pixels within 容差 of the transparency colour, inclusive,
                                        ' are skipped, and every other pixel must match the
                                        ' capture in all three channels.
                                        If Math.Abs(Int(arrData_B(2, lngB_Height, lngB_Width)) - r) <= 容差 And _
                                           Math.Abs(Int(arrData_B(1, lngB_Height, lngB_Width)) - g) <= 容差 And _
                                           Math.Abs(Int(arrData_B(0, lngB_Height, lngB_Width)) - b) <= 容差 Then
                                        Else
                                            If Math.Abs(Int(arrData_A(2, (W_PositionA + lngB_Height), (lngA_Position + lngB_Width))) - _
                                                        Int(arrData_B(2, lngB_Height, lngB_Width))) >= 容差 Then GoTo NextPosition
                                            If Math.Abs(Int(arrData_A(1, (W_PositionA + lngB_Height), (lngA_Position + lngB_Width))) - _
                                                        Int(arrData_B(1, lngB_Height, lngB_Width))) >= 容差 Then GoTo NextPosition
                                            If Math.Abs(Int(arrData_A(0, (W_PositionA + lngB_Height), (lngA_Position + lngB_Width))) - _
                                                        Int(arrData_B(0, lngB_Height, lngB_Width))) >= 容差 Then GoTo NextPosition
                                        End If
                                        ' At the first pixel of each offset, an extra probe checks
                                        ' the small image's centre pixel at column Int((width − 2)
                                        ' / 2) and row Int((height − 2) / 2), which is column 9,
                                        ' row 4 for a 20 × 10 image. A wrong offset can then fail
                                        ' after two pixels rather than after a long scan. The
                                        ' probe is skipped when the centre pixel is itself
                                        ' transparent.
                                        If lngB_Height = 0 And lngB_Width = 0 Then '检查第一点的值与大图一样 再检查宏图中心点是否一样
                                            If Math.Abs(Int(arrData_B(2, Int((bmpB.Width - 2) / 2),
                                                                         Int((bmpB.Height - 2) / 2))) - r) <= 容差 And _
                                               Math.Abs(Int(arrData_B(1, Int((bmpB.Width - 2) / 2),
                                                                         Int((bmpB.Height - 2) / 2))) - g) <= 容差 And _
                                               Math.Abs(Int(arrData_B(0, Int((bmpB.Width - 2) / 2),
                                                                         Int((bmpB.Height - 2) / 2))) - b) <= 容差 Then
                                            Else
                                                If Math.Abs(Int(arrData_A(2, (W_PositionA + Int((bmpB.Width - 2) / 2)),
                                                                             (lngA_Position + Int((bmpB.Height - 2) / 2)))) - _
                                                            Int(arrData_B(2, Int((bmpB.Width - 2) / 2),
                                                                         Int((bmpB.Height - 2) / 2)))) >= 容差 Then GoTo NextPosition

                                                If Math.Abs(Int(arrData_A(1, (W_PositionA + Int((bmpB.Width - 2) / 2)),
                                                                             (lngA_Position + Int((bmpB.Height - 2) / 2)))) - _
                                                            Int(arrData_B(1, Int((bmpB.Width - 2) / 2),
                                                                         Int((bmpB.Height - 2) / 2)))) >= 容差 Then GoTo NextPosition

                                                If Math.Abs(Int(arrData_A(0, (W_PositionA + Int((bmpB.Width - 2) / 2)),
                                                                             (lngA_Position + Int((bmpB.Height - 2) / 2)))) - _
                                                            Int(arrData_B(0, Int((bmpB.Width - 2) / 2),
                                                                         Int((bmpB.Height - 2) / 2)))) >= 容差 Then GoTo NextPosition

                                            End If
                                        End If

                                    Else
                                        ' Without transparency every compared pixel counts,
                                        ' starting with (0, 0).
                                        If Math.Abs(Int(arrData_A(2, (W_PositionA + lngB_Height), (lngA_Position + lngB_Width))) - _
                                                    Int(arrData_B(2, lngB_Height, lngB_Width))) >= 容差 Then GoTo NextPosition
                                        If Math.Abs(Int(arrData_A(1, (W_PositionA + lngB_Height), (lngA_Position + lngB_Width))) - _
                                                    Int(arrData_B(1, lngB_Height, lngB_Width))) >= 容差 Then GoTo NextPosition
                                        If Math.Abs(Int(arrData_A(0, (W_PositionA + lngB_Height), (lngA_Position + lngB_Width))) - _
                                                    Int(arrData_B(0, lngB_Height, lngB_Width))) >= 容差 Then GoTo NextPosition

                                        ' Besides the centre, this probe also checks the pixel at
                                        ' (width − 2, height − 2), the far corner of the compared
                                        ' area.
                                        If lngB_Height = 0 And lngB_Width = 0 Then '检查第一点的值与大图一样 再检查宏图中心点是否一样

                                            If Math.Abs(Int(arrData_A(2, W_PositionA + bmpB.Width - 2, (lngA_Position + bmpB.Height - 2))) - _
                                                        Int(arrData_B(2, (bmpB.Width - 2), (bmpB.Height - 2)))) >= 容差 Then GoTo NextPosition

                                            If Math.Abs(Int(arrData_A(1, W_PositionA + bmpB.Width - 2, (lngA_Position + bmpB.Height - 2))) - _
                                                        Int(arrData_B(1, (bmpB.Width - 2), (bmpB.Height - 2)))) >= 容差 Then GoTo NextPosition

                                            If Math.Abs(Int(arrData_A(0, W_PositionA + bmpB.Width - 2, (lngA_Position + bmpB.Height - 2))) - _
                                                        Int(arrData_B(0, (bmpB.Width - 2), (bmpB.Height - 2)))) >= 容差 Then GoTo NextPosition

                                            If Math.Abs(Int(arrData_A(2, W_PositionA + Int((bmpB.Width - 2) / 2), _
                                                             (lngA_Position + Int((bmpB.Height - 2) / 2)))) - _
                                                            Int(arrData_B(2, Int((bmpB.Width - 2) / 2),
                                                                         Int((bmpB.Height - 2) / 2)))) >= 容差 Then GoTo NextPosition

                                            If Math.Abs(Int(arrData_A(1, W_PositionA + Int((bmpB.Width - 2) / 2), _
                                                             (lngA_Position + Int((bmpB.Height - 2) / 2)))) - _
                                                            Int(arrData_B(1, Int((bmpB.Width - 2) / 2),
                                                                         Int((bmpB.Height - 2) / 2)))) >= 容差 Then GoTo NextPosition
                                            If Math.Abs(Int(arrData_A(0, W_PositionA + Int((bmpB.Width - 2) / 2), _
                                                             (lngA_Position + Int((bmpB.Height - 2) / 2)))) - _
                                                            Int(arrData_B(0, Int((bmpB.Width - 2) / 2),
                                                                         Int((bmpB.Height - 2) / 2)))) >= 容差 Then GoTo NextPosition
                                        End If

                                    End If
                                Else
                                    ' Fuzzy mode counts mismatching pixels instead of stopping at
                                    ' the first one. A pixel counts once, however many of its
                                    ' channels differ.
                                    If 透明色标记 Then
                                        If Math.Abs(Int(arrData_B(2, lngB_Height, lngB_Width)) - r) <= 容差 And _
                                           Math.Abs(Int(arrData_B(1, lngB_Height, lngB_Width)) - g) <= 容差 And _
                                           Math.Abs(Int(arrData_B(0, lngB_Height, lngB_Width)) - b) <= 容差 Then
                                        Else
                                            If Math.Abs(Int(arrData_A(2, (W_PositionA + lngB_Height),
                                                                       (lngA_Position + lngB_Width))) -
                                                       Int(arrData_B(2, lngB_Height, lngB_Width))) >= 容差 Or _
                                               Math.Abs(Int(arrData_A(1, (W_PositionA + lngB_Height),
                                                                        (lngA_Position + lngB_Width))) -
                                                        Int(arrData_B(1, lngB_Height, lngB_Width))) >= 容差 Or _
                                               Math.Abs(Int(arrData_A(0, (W_PositionA + lngB_Height),
                                                                        (lngA_Position + lngB_Width))) -
                                                        Int(arrData_B(0, lngB_Height, lngB_Width))) >= 容差 Then
                                                失败数 += 1
                                            End If
                                        End If
                                    Else

                                        If Math.Abs(Int(arrData_A(2, (W_PositionA + lngB_Height),
                                                                    (lngA_Position + lngB_Width))) -
                                                    Int(arrData_B(2, lngB_Height, lngB_Width))) >= 容差 Or _
                                            Math.Abs(Int(arrData_A(1, (W_PositionA + lngB_Height),
                                                                    (lngA_Position + lngB_Width))) -
                                                    Int(arrData_B(1, lngB_Height, lngB_Width))) >= 容差 Or _
                                            Math.Abs(Int(arrData_A(0, (W_PositionA + lngB_Height),
                                                                    (lngA_Position + lngB_Width))) -
                                                    Int(arrData_B(0, lngB_Height, lngB_Width))) >= 容差 Then
                                            失败数 += 1
                                        End If

                                    End If

                                    ' The offset is abandoned only when failures exceed the
                                    ' budget, so exactly 允许失败数 failures still match.
                                    If 失败数 > 允许失败数 Then '效果图错误点大于图允许失败数时,跳出以下两层循环
                                        GoTo NextPosition
                                    End If
                                End If
                            Next
                        Next
                        ' Reaching this line means every compared pixel passed or the failures
                        ' stayed within budget. Jumping to NextPosition still advances W_PositionA
                        ' once, so b_result is what stops both loops at their next iteration.
                        bln成功 = True
                        返回X = W_PositionA + X1
                        返回Y = lngA_Position + Y1
                        b_result = True
NextPosition:
                    Next
                Next
            End If
        Catch ex As Exception
        Finally
            ' bmpA is always set here, because 区域截图 runs before the Try. bmpB is still Nothing if
            ' loading 小图 failed.
            Try '释放资源
                bmpA.Dispose()
                If bmpB IsNot Nothing Then bmpB.Dispose()
            Catch ex As Exception
            End Try
        End Try
        ' After a caught exception bln成功 stays False unless a match had already been recorded.
        Return bln成功
    End Function

    ''' <summary>
    ''' Copies the captured rectangle as 24bpp bytes and returns the first pixel within tolerance of
    ''' 色值, scanning row by row from the top, in screen coordinates. 色值 uses the BBGGRR layout,
    ''' where 0000FF is pure red, while 偏色 is read as red, green, blue with each pair taken as a
    ''' decimal number. The default 050505 therefore allows ±5 per channel, inclusive. A 偏色 not six
    ''' characters long, a bad region or any exception gives False with -1, -1.
    ''' </summary>
    Public Function 区域找色EX(ByVal X1 As Integer,
             ByVal Y1 As Integer,
             ByVal X2 As Integer,
             ByVal Y2 As Integer,
             ByVal 色值 As String,
             ByRef 返回X As Integer,
             ByRef 返回Y As Integer,
             Optional ByVal 偏色 As String = "050505") _
             As Boolean
        区域找色EX = False
        返回X = -1
        返回Y = -1
        Dim bmp As Bitmap = Nothing
        Try

            If 偏色.Length <> 6 Then Exit Function
            If X1 < 0 Or Y1 < 0 Or X2 <= X1 Or Y2 <= Y1 Then Exit Function

            Dim bytes() As Byte = 十六进制转RGB(色值)

            bmp = 区域截图(X1, Y1, X2, Y2)

            Dim lngR As Integer
            Dim lngG As Integer
            Dim lngB As Integer

            lngR = Mid(偏色, 1, 2)
            lngG = Mid(偏色, 3, 2)
            lngB = Mid(偏色, 5, 2)

            Dim bmpData As BitmapData = _
                bmp.LockBits(New Rectangle(0, 0, _
                                           bmp.Width, _
                                           bmp.Height), _
                                         ImageLockMode.ReadOnly, _
                                         PixelFormat.Format24bppRgb)

            Dim I_bmpA_Width As Integer = bmpData.Stride
            Dim bmpStartA As IntPtr = bmpData.Scan0
            Dim lngA_Last As Integer = bmp.Height * _
                                        I_bmpA_Width - 1

            Dim arrTempA(lngA_Last) As Byte

            System.Runtime.InteropServices.Marshal.Copy _
                        (bmpStartA, _
                         arrTempA, _
                         0, _
                         lngA_Last + 1)

            bmp.UnlockBits(bmpData)

            For y As Integer = 0 To bmp.Height - 1

                ' Stride can exceed width × 3, so each row is addressed as y × Stride rather than
                ' as y × width × 3.
                Dim W_PositionA_Start As Integer = y * I_bmpA_Width

                For x As Integer = 0 To bmp.Width - 1

                    Dim W_PositionA As Integer = W_PositionA_Start + x * 3

                    ' Memory order is blue, green, red, so bytes(2) is compared with offset 0 and
                    ' bytes(0), the red value, with offset 2.
                    If Math.Abs(CInt(bytes(2)) - arrTempA(W_PositionA)) <= lngB And _
                       Math.Abs(CInt(bytes(1)) - arrTempA(W_PositionA + 1)) <= lngG And _
                       Math.Abs(CInt(bytes(0)) - arrTempA(W_PositionA + 2)) <= lngR Then
                        区域找色EX = True
                        返回X = x + X1
                        返回Y = y + Y1
                        ' Exit Function inside the Try still runs the Finally, which disposes the
                        ' capture.
                        Exit Function
                    End If
                Next
            Next

        Catch
        Finally
            If bmp IsNot Nothing Then bmp.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Counts every pixel in the rectangle that matches 色值 within 偏色, using the same capture, byte
    ''' layout and inclusive per-channel test as 区域找色EX. The bounds check accepts X2 = X1 or Y2 =
    ''' Y1, but 区域截图 then throws on the zero-size bitmap, and the Catch leaves the result at 0. Any
    ''' other failure also yields 0.
    ''' </summary>
    Public Function 统计区域颜色数量(ByVal X1 As Integer,
               ByVal Y1 As Integer,
               ByVal X2 As Integer,
               ByVal Y2 As Integer,
               ByVal 色值 As String,
               Optional ByVal 偏色 As String = "000000") _
               As Integer
        统计区域颜色数量 = 0
        Dim bmp As Bitmap = Nothing
        Try
            Dim 总数 As Integer = 0
            If 偏色.Length <> 6 Then Exit Function
            If X1 < 0 Or Y1 < 0 Or X2 < X1 Or Y2 < Y1 Then Exit Function

            Dim bytes() As Byte = 十六进制转RGB(色值)

            bmp = 区域截图(X1, Y1, X2, Y2)

            Dim lngR As Integer
            Dim lngG As Integer
            Dim lngB As Integer

            lngR = Mid(偏色, 1, 2)
            lngG = Mid(偏色, 3, 2)
            lngB = Mid(偏色, 5, 2)

            Dim bmpData As BitmapData = _
                bmp.LockBits(New Rectangle(0, 0, _
                                           bmp.Width, _
                                           bmp.Height), _
                                         ImageLockMode.ReadOnly, _
                                         PixelFormat.Format24bppRgb)

            Dim I_bmpA_Width As Integer = bmpData.Stride
            Dim bmpStartA As IntPtr = bmpData.Scan0
            Dim lngA_Last As Integer = bmp.Height * _
                                        I_bmpA_Width - 1

            Dim arrTempA(lngA_Last) As Byte

            System.Runtime.InteropServices.Marshal.Copy _
                        (bmpStartA, _
                         arrTempA, _
                         0, _
                         lngA_Last + 1)

            bmp.UnlockBits(bmpData)

            For y As Integer = 0 To bmp.Height - 1

                Dim W_PositionA_Start As Integer = _
                                        y * I_bmpA_Width

                For x As Integer = 0 To bmp.Width - 1

                    Dim W_PositionA As Integer = W_PositionA_Start + x * 3

                    If Math.Abs(CInt(bytes(2)) - arrTempA(W_PositionA)) <= lngB And _
                       Math.Abs(CInt(bytes(1)) - arrTempA(W_PositionA + 1)) <= lngG And _
                       Math.Abs(CInt(bytes(0)) - arrTempA(W_PositionA + 2)) <= lngR Then
                        总数 += 1
                    End If
                Next
            Next
            ' The Finally still runs after this Return and disposes the capture.
            Return 总数
        Catch
        Finally
            If bmp IsNot Nothing Then bmp.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Counts placements of the image at 图片路径 by calling 区域找图 repeatedly with a moving top-left
    ''' corner, while the right and bottom edges stay fixed. After a hit, the next search starts 3
    ''' pixels to the right on the hit's row, so a second hit less than 3 pixels further right on
    ''' that row is not counted. When a search from mid-row fails, it restarts at the left edge one
    ''' row below the last hit, and counting stops when a search from the left edge finds nothing.
    ''' </summary>
    Public Function 区域查找图片数量(ByVal 左坐标 As Integer,
               ByVal 上坐标 As Integer,
               ByVal 右坐标 As Integer,
               ByVal 下坐标 As Integer,
               ByVal 图片路径 As String,
               ByVal 相似度 As Double) As Integer
        Dim px3 As Integer = 左坐标
        Dim py3 As Integer = 上坐标
        Dim px4 As Integer = 右坐标
        Dim py4 As Integer = 下坐标
        Dim X As Integer
        Dim Y As Integer
        Dim 总数 As Integer = 0
        Dim Y2 As Integer
        Do
            区域找图(px3, py3, px4, py4, 图片路径, X, Y, 相似度)
            ' The three clauses reduce to this: a hit counts when it lies on the current start row
            ' or when the search began at the left edge. A hit below the start row found during a
            ' mid-row search is not counted here; the restart from the left edge covers it. With
            ' hits at (100, 50) and (200, 50) inside 0, 0, 300, 100, the total is 2. The first
            ' search counts (100, 50) and moves to (103, 50), and the second counts (200, 50) and
            ' moves to (203, 50). The third fails and restarts at (0, 51), and the fourth fails
            ' from the left edge.
            If (X >= 0 And Y >= 0 And Y = py3 And px3 = 左坐标) _
                Or (X >= 0 And Y >= 0 And Y = py3 And px3 <> 左坐标) _
                Or (X >= 0 And Y >= 0 And px3 = 左坐标 And Y <> py3) Then
                总数 += 1
                Y2 = Y
                ' Stepping 3 pixels to the right of the hit keeps the next search from finding the
                ' same placement again.
                px3 = X + 3
                py3 = Y
            Else
                If px3 > 左坐标 Then
                    px3 = 左坐标
                    ' Y2 + 1 moves below the last counted hit. Before any hit Y2 is 0, but this
                    ' branch needs px3 > 左坐标, and only a hit sets px3 that way.
                    py3 = Y2 + 1
                Else
                    Exit Do
                End If
            End If
        Loop
        Return 总数
    End Function
End Module
End Namespace

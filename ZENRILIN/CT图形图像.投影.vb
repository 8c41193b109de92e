' Scales each pixel's alpha and layers a processed copy beneath an untouched snapshot of the
' image. ApplyBrightness does the byte-level work. ResizeImage and CropImage each copy the input,
' then run ClampAlphaChannel, CompressBitmap and ApplyBrightness in that order, and finally draw
' the original back on top. Exceptions inside these steps are caught and ignored.
#Region "Imports"
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
#End Region

Namespace ZENRILIN
	Partial Friend Class CT图形图像

		''' <summary>
		''' e is clamped to 0..1, so alpha can only drop. For example, a byte of 200 with e=0.5
		''' becomes 100.
		''' </summary>
		Friend Shared Sub ApplyBrightness(ByRef b As Bitmap, ByVal e As Double)
			If (e > 1) Then
				e = 1
			ElseIf (e < 0) Then
				e = 0
			End If

			Dim BD As New BitmapData
			BD = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format32bppArgb)
			Dim 字节 As Byte() = New Byte(BD.Stride * BD.Height - 1) {}
			'计算需要修改的字节长度，4位代表透明度、红色、绿色、蓝色(32-bits)，3位代表(24-bits)
			Dim 修改低字节 As Integer = CInt(BD.Stride / BD.Width)
			Marshal.Copy(BD.Scan0, 字节, 0, 字节.Length)

			Try
				Dim 增加字节 As Integer = 字节.Length - 修改低字节

				' Each pixel is 4 bytes in this format, and offset i+3 is the alpha byte because
				' Format32bppArgb is stored as B,G,R,A. The loop stops at Length minus one pixel
				' so that i+3 stays in range.
				For i As Integer = 0 To 增加字节 Step 修改低字节
					Try
						Dim R As Integer = 字节(i + 3)
						R = CInt(R * e)
						If (R < 0) Then
							R = 0
						ElseIf (R > 255) Then
							R = 255
						End If
						字节(i + 3) = CByte(R)
					Catch ex As Exception
					End Try
				Next

				Marshal.Copy(字节, 0, BD.Scan0, 字节.Length)
			Catch ex As Exception
			Finally
				' Unlocking in Finally keeps the bitmap usable even if the copy back fails.
				b.UnlockBits(BD)
			End Try
		End Sub

		Friend Shared Sub ResizeImage(ByRef b As Bitmap, ByVal e As Integer, ByVal g As Integer)
			Dim q As Double
			Try
				Using bg As New Bitmap(b)
					If (g > 50) Then
						g = 50
					ElseIf (g < 1) Then
						g = 1
					End If

					图形图像.ClampAlphaChannel(b)
					' CInt rounds halves to even, so e=5 passes 2.
					CompressBitmap(b, CInt(e / 2))
					Try
						' g is clamped to 1..50 and becomes a factor. For example, g=25 halves
						' alpha, while g=50 leaves it unchanged.
						q = g / 50
					Catch ex As Exception
					End Try
					ApplyBrightness(b, q)

					Using g_ As Graphics = Graphics.FromImage(b)
						g_.DrawImage(bg, New Rectangle(0, 0, b.Width, b.Height), New Rectangle(0, 0, b.Width, b.Height), GraphicsUnit.Pixel)
					End Using
				End Using
			Catch ex As Exception
			End Try
		End Sub

		Friend Shared Sub CropImage(ByRef b As Bitmap, ByVal e As Integer, ByVal g As Integer, ByVal i As Point)
			Dim z As Double
			Try
				Using bg As New Bitmap(b)
					If (g > 50) Then
						g = 50
					ElseIf (g < 1) Then
						g = 1
					End If

					Using bt As New Bitmap(b.Width, b.Height)
						Using g_ As Graphics = Graphics.FromImage(bt)
							g_.DrawImage(b, New Rectangle(0, 0, b.Width, b.Height), New Rectangle(0, 0, b.Width, b.Height), GraphicsUnit.Pixel)
						End Using

						图形图像.ClampAlphaChannel(bt)
						CompressBitmap(bt, CInt(e / 2))
						Try
							z = g / 50
						Catch ex As Exception
						End Try
						ApplyBrightness(bt, z)

						Dim result As New Bitmap(b.Width, b.Height)
						Using gr As Graphics = Graphics.FromImage(result)
							' The processed copy is shifted by i and the original is drawn over it
							' at the origin. The new bitmap then replaces the caller's b through
							' ByRef.
							gr.DrawImage(bt, New Rectangle(i.X, i.Y, b.Width, b.Height), New Rectangle(0, 0, b.Width, b.Height), GraphicsUnit.Pixel)
							gr.DrawImage(bg, New Rectangle(0, 0, b.Width, b.Height), New Rectangle(0, 0, b.Width, b.Height), GraphicsUnit.Pixel)
						End Using
						b = result
					End Using
				End Using
			Catch ex As Exception
			End Try
		End Sub

	End Class
End Namespace

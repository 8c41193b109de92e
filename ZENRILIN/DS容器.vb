' Draws a custom panel whose background is a source bitmap stretched by nine-slice scaling around
' ContentMargins, with a colored caption over its top band, an optional 21-pixel gradient strip on
' the left and an optional border. Each property setter stores its value and calls Invalidate, so
' OnPaint runs again. OnPaint has get_bmp compose a fresh bitmap on every paint, then draws the
' gradient and border straight onto the screen. 更新缓冲图像 composes the same layers into _buffer and
' assigns it as BackgroundImage. Painting is skipped in design mode, and exceptions while
' composing are swallowed, so MyBase.OnPaint still runs.
Imports System.Drawing.Drawing2D
Namespace ZENRILIN
Friend Class DS容器
	''' <summary>
	''' When this or _gradientColor is Empty or Transparent, that layer is not drawn.
	''' </summary>
	Private _borderColor As Color = Color.Empty
	Private _gradientColor As Color = Color.Empty
	Private _text As String = ""
	Private _textAlignment As Text_Align
	Private _fitImage As Boolean = True
	Private _textColor As Color = Color.Black
	Private _image As Bitmap = Nothing
	''' <summary>
	''' Left, Top, Right and Bottom give the fixed edge sizes for the nine-slice drawing in get_bmp,
	''' and its Update event repaints the control through 边距_Update.
	''' </summary>
	Private WithEvents _边距 As New 图形图像.切割边距
	Private _zoomFactor As Single = 1
	''' <summary>
	''' Used only for the caption rectangle: Top is its height, and Left plus Right are subtracted
	''' from the control width.
	''' </summary>
	Private WithEvents _PanelBounds As New 图形图像.切割边距
	Private _textImage As New CT图形图像.彩色文字图像
	Private _useTextImage As Boolean = False
	Private _offset As New Point(0, 0)
	Private _buffer As Bitmap = Nothing

	''' <summary>
	''' Reads always return True and the setter ignores its value, so base double buffering cannot
	''' be switched off.
	''' </summary>
	Protected Overrides Property DoubleBuffered As Boolean
		Get
			Return True
		End Get
		Set(ByVal value As Boolean)
			MyBase.DoubleBuffered = True
		End Set
	End Property

	<ComponentModel.DefaultValue(False)>
	Public Property UseTextImage As Boolean
		Get
			Return _useTextImage
		End Get
		Set(ByVal value As Boolean)
			_useTextImage = value
			Invalidate()
		End Set
	End Property

	<ComponentModel.DefaultValue("")>
	Public Overrides Property Text As String
		Get
			Return _text
		End Get
		Set(ByVal value As String)
			_text = value
			Invalidate()
		End Set
	End Property

	''' <summary>
	''' Shares _text with Text, so setting either property changes both.
	''' </summary>
	<ComponentModel.DefaultValue("")>
	Public Property Caption As String
		Get
			Return _text
		End Get
		Set(ByVal value As String)
			_text = value
			Invalidate()
		End Set
	End Property

	Public Function GetOffset() As Point
		Return _offset
	End Function

	Public Sub SetOffset(ByVal value As Point)
		_offset = value
		Invalidate()
	End Sub

	<ComponentModel.DefaultValue(True)>
	Public Property FitImage As Boolean
		Get
			Return _fitImage
		End Get
		Set(ByVal value As Boolean)
			_fitImage = value
			Invalidate()
		End Set
	End Property

	''' <summary>
	''' Forwards to the base Padding; unlike the other setters it does not call Invalidate itself.
	''' </summary>
	<ComponentModel.TypeConverterAttribute(GetType(DirectDesigner)),
		 ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content),
		 ComponentModel.MergableProperty(True)>
	Public Property ContentPadding() As Windows.Forms.Padding
		Get
			Return MyBase.Padding
		End Get
		Set(ByVal padding1 As Windows.Forms.Padding)
			MyBase.Padding = padding1
		End Set
	End Property

	<ComponentModel.TypeConverterAttribute(GetType(DirectDesigner)),
		 ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content),
		 ComponentModel.MergableProperty(True)>
	Public Property ContentMargins As 图形图像.切割边距
		Get
			Return _边距
		End Get
		Set(ByVal value As 图形图像.切割边距)
			_边距 = value
			Invalidate()
		End Set
	End Property

	<ComponentModel.DefaultValue(1)>
	Public Property ZoomFactor As Single
		Get
			Return _zoomFactor
		End Get
		Set(ByVal value As Single)
			_zoomFactor = value
			Invalidate()
		End Set
	End Property

	<ComponentModel.DefaultValue(0)>
	Public Property TextAlignment As Text_Align
		Get
			Return _textAlignment
		End Get
		Set(ByVal value As Text_Align)
			_textAlignment = value
			Invalidate()
		End Set
	End Property

	Public Function GetImage() As Bitmap
		Return _image
	End Function

	Public Sub SetImage(ByVal value As Bitmap)
		_image = value
		Invalidate()
	End Sub

	<ComponentModel.DefaultValue(GetType(Color), "Black")>
	Public Property TextColor As Color
		Get
			Return _textColor
		End Get
		Set(ByVal value As Color)
			_textColor = value
			Invalidate()
		End Set
	End Property

	<ComponentModel.DefaultValue(GetType(Color), "Empty")>
	Public Property BorderColor As Color
		Get
			Return _borderColor
		End Get
		Set(ByVal value As Color)
			_borderColor = value
			Invalidate()
		End Set
	End Property

	<ComponentModel.DefaultValue(GetType(Color), "Empty")>
	Public Property GradientColor As Color
		Get
			Return _gradientColor
		End Get
		Set(ByVal value As Color)
			_gradientColor = value
			Invalidate()
		End Set
	End Property

	''' <summary>
	''' In design mode Refresh repaints at once; at run time Update only paints areas that are
	''' already invalidated.
	''' </summary>
	Private Sub 刷新背景()
		If DesignMode Then
			Refresh()
		Else
			Update()
		End If
	End Sub

	''' <summary>
	''' Returns a 1x1 bitmap when no image is set and Nothing when any step throws; the caller owns
	''' and disposes the result.
	''' </summary>
	Private Function get_bmp() As Bitmap
		Try
			If _image Is Nothing Then
				Return New Bitmap(1, 1)
			End If
			Dim BMP As New Bitmap(Width, Height)
			Using G As Graphics = Graphics.FromImage(BMP)
				Using clipRegion As New Region(New Rectangle(0, 0, Width, Height))
					G.SetClip(clipRegion, CombineMode.Replace)
				End Using
				G.SmoothingMode = SmoothingMode.HighQuality
				' Nine slices: corners are copied at fixed size, while edges and centre stretch.
				' With Width 100, a 40-pixel-wide image and Left = Right = 8, the top middle slice
				' maps 24 source pixels onto 83 pixels and the right column starts at x = 91.
				G.DrawImage(_image, New Rectangle(0, 0, _边距.Left, _边距.Top),
					New Rectangle(0, 0, _边距.Left, _边距.Top), GraphicsUnit.Pixel)
				G.DrawImage(_image, New Rectangle(_边距.Left, 0, Width - _边距.Left - _边距.Right - 1, _边距.Top),
					New Rectangle(_边距.Left, 0, _image.Width - _边距.Left - _边距.Right, _边距.Top), GraphicsUnit.Pixel)
				G.DrawImage(_image, New Rectangle(Width - _边距.Right - 1, 0, _边距.Right, _边距.Top),
					New Rectangle(_image.Width - _边距.Right, 0, _边距.Right, _边距.Top), GraphicsUnit.Pixel)
				G.DrawImage(_image, New Rectangle(0, _边距.Top, _边距.Left, Height - _边距.Top - _边距.Bottom - 1),
					New Rectangle(0, _边距.Top, _边距.Left, _image.Height - _边距.Top - _边距.Bottom), GraphicsUnit.Pixel)
				G.DrawImage(_image, New Rectangle(_边距.Left, _边距.Top, Width - _边距.Left - _边距.Right - 1, Height - _边距.Top - _边距.Bottom - 1),
					New Rectangle(_边距.Left, _边距.Top, _image.Width - _边距.Left - _边距.Right, _image.Height - _边距.Top - _边距.Bottom), GraphicsUnit.Pixel)
				G.DrawImage(_image, New Rectangle(Width - _边距.Right - 1, _边距.Top, _边距.Right, Height - _边距.Top - _边距.Bottom - 1),
					New Rectangle(_image.Width - _边距.Right, _边距.Top, _边距.Right, _image.Height - _边距.Top - _边距.Bottom), GraphicsUnit.Pixel)
				G.DrawImage(_image, New Rectangle(0, Height - _边距.Bottom - 1, _边距.Left, _边距.Bottom),
					New Rectangle(0, _image.Height - _边距.Bottom, _边距.Left, _边距.Bottom), GraphicsUnit.Pixel)
				G.DrawImage(_image, New Rectangle(_边距.Left, Height - _边距.Bottom - 1, Width - _边距.Left - _边距.Right - 1, _边距.Bottom),
					New Rectangle(_边距.Left, _image.Height - _边距.Bottom, _image.Width - _边距.Left - _边距.Right, _边距.Bottom), GraphicsUnit.Pixel)
				G.DrawImage(_image, New Rectangle(Width - _边距.Right - 1, Height - _边距.Bottom - 1, _边距.Right, _边距.Bottom),
					New Rectangle(_image.Width - _边距.Right, _image.Height - _边距.Bottom, _边距.Right, _边距.Bottom), GraphicsUnit.Pixel)

				Dim textX As Integer = 10
				Dim textWidth As Integer = 0
				' The text is measured with no width limit, then widened by 4 pixels of padding
				' before it is placed.
				textWidth = CT图形图像.MeasureColoredText(_text, Font, Integer.MaxValue, 2, 0).Width
				textWidth = textWidth + 4
				' Centre is the fallback. With Width 200 and a measured width of 60, textWidth is
				' 64: Center gives x = 68, Right gives 136 and Left gives 0. CInt rounds halves to
				' even, so 68.5 becomes 68.
				textX = CInt((Width - textWidth) / 2)
				Select Case _textAlignment
					Case Text_Align.Center
						textX = CInt((Width - textWidth) / 2)
					Case Text_Align.Left
						textX = 0
					Case Text_Align.Right
						textX = Width - 0 - textWidth
				End Select
				_textImage.字体 = Font
				Dim bounds As 图形图像.切割边距 = _PanelBounds
				' ForeColor is passed in both branches; FitImage only decides whether the second
				' color is TextColor or Transparent.
				If _fitImage Then
					_textImage.绘制到Graphic(G, New Rectangle(textX + _offset.X, _offset.Y, Width - bounds.Left - bounds.Right, bounds.Top), _text, ForeColor, _textColor, True, False)
				Else
					_textImage.绘制到Graphic(G, New Rectangle(textX + _offset.X, _offset.Y, Width - bounds.Left - bounds.Right, bounds.Top), _text, ForeColor, Color.Transparent, True, False)
				End If
				bounds = Nothing
			End Using
			' Runs after the text is drawn, so the caption goes through GetRoundBitmap and
			' ToGrayBitmap along with the background; the gray step is last and applies only when
			' the control is disabled.
			If _zoomFactor <> 1 Then
				GetRoundBitmap(BMP, _zoomFactor)
			End If
			If Not Enabled Then
				ToGrayBitmap(BMP)
			End If
			Return BMP
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Draws the composed bitmap only when an image is set; the gradient and border layers can
	''' still appear without an image.
	''' </summary>
	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		Try
			If Not DesignMode Then
				If GetImage() IsNot Nothing Then
					Using bmp As Bitmap = get_bmp()
						e.Graphics.DrawImage(bmp, New Rectangle(0, 0, Width, Height), New Rectangle(0, 0, Width, Height), GraphicsUnit.Pixel)
					End Using
				End If
				If _gradientColor <> Color.Empty AndAlso _gradientColor <> Color.Transparent Then
					' A vertical gradient from GetDarkerColor(_gradientColor, 0.1F) at the top to
					' _gradientColor at the bottom, filled only over the leftmost 21 columns.
					Using br As New LinearGradientBrush(New Point(0, 0), New Point(0, Height),
						颜色处理.GetDarkerColor(_gradientColor, 0.1F), _gradientColor)
						e.Graphics.FillRectangle(br, New Rectangle(0, 0, 21, Height))
					End Using
				End If
				If _borderColor <> Color.Empty AndAlso _borderColor <> Color.Transparent Then
					Using borderPen As New Pen(_borderColor)
						' Width - 1 and Height - 1 keep the one-pixel pen inside the client area,
						' so the right and bottom edges show.
						e.Graphics.DrawRectangle(borderPen, New Rectangle(0, 0, Width - 1, Height - 1))
					End Using
				End If
			End If
		Catch
		End Try
		MyBase.OnPaint(e)
	End Sub

	''' <summary>
	''' Builds the same layers as OnPaint, but into an off-screen bitmap that becomes
	''' BackgroundImage; the previous _buffer is disposed first so one bitmap is held at a time.
	''' </summary>
	Private Sub 更新缓冲图像()
		Try
			If _buffer IsNot Nothing Then
				_buffer.Dispose()
			End If
			_buffer = New Bitmap(Width, Height)
			Using G As Graphics = Graphics.FromImage(_buffer)
				G.SetClip(New Region(New Rectangle(0, 0, Width, Height)), CombineMode.Replace)
				If GetImage() IsNot Nothing Then
					Using bmp As Bitmap = get_bmp()
						G.DrawImage(bmp, New Rectangle(0, 0, Width, Height), New Rectangle(0, 0, Width, Height), GraphicsUnit.Pixel)
					End Using
				End If
				If _gradientColor <> Color.Empty AndAlso _gradientColor <> Color.Transparent Then
					Using br As New LinearGradientBrush(New Point(0, 0), New Point(0, Height),
						颜色处理.GetDarkerColor(_gradientColor, 0.1F), _gradientColor)
						G.FillRectangle(br, New Rectangle(0, 0, 21, Height))
					End Using
				End If
				If _borderColor <> Color.Empty AndAlso _borderColor <> Color.Transparent Then
					G.DrawRectangle(New Pen(_borderColor), New Rectangle(0, 0, Width - 1, Height - 1))
				End If
			End Using
			' The old background image is disposed before it is replaced, which makes this control
			' the owner of any image assigned to BackgroundImage.
			If BackgroundImage IsNot Nothing Then
				BackgroundImage.Dispose()
			End If
			BackgroundImage = _buffer
		Catch
		End Try
	End Sub

	''' <summary>
	''' UserPaint and AllPaintingInWmPaint route all drawing through OnPaint, and ResizeRedraw
	''' repaints the whole control on every size change.
	''' </summary>
	Public Sub New()
		InitializeComponent()
		SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
		SetStyle(ControlStyles.AllPaintingInWmPaint, True)
		SetStyle(ControlStyles.UserPaint, True)
		SetStyle(ControlStyles.ResizeRedraw, True)
		DoubleBuffered = True
	End Sub

	''' <summary>
	''' Invalidates only when both dimensions are nonzero, because a zero-sized control has nothing
	''' to compose.
	''' </summary>
	Private Sub DS容器_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
		If Width <> 0 Then
			If Height <> 0 Then
				Invalidate()
			End If
		End If
	End Sub

	Private Sub 边距_Update() Handles _边距.Update
		Invalidate()
	End Sub

	Private Sub DS容器_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
	End Sub

	''' <summary>
	''' Center is 0, matching the DefaultValue(0) on TextAlignment.
	''' </summary>
	Public Enum Text_Align As Integer
		Center = 0
		Left = 1
		Right = 2
	End Enum
End Class
End Namespace

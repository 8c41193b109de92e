' Builds a GraphicsPath from a bitmap's pixels and declares several holder types.
' CreateOutlinePath locks the bitmap once, copies its bytes into a managed array and keeps each
' pixel whose alpha reaches a threshold. 切割边距 stores four margins and raises Update whenever one
' is set. 形状和路径 pairs a region and a path with an integer mode. 彩色文字图像 holds the state for drawing
' colored text and images: links, shadow, stroke, spacing, rendering quality and canvas size.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace ZENRILIN
Partial Class CT图形图像

    ''' <summary>
    ''' B is taken as Object, so Width, Height, LockBits and UnlockBits are resolved late at run
    ''' time. Fuzzy is clamped to 0..1 and scaled to an alpha threshold. With the default 0.2,
    ''' CInt(51.0) gives 51, so pixels with alpha 51 or more join the path. With 0, the threshold is
    ''' 0 and every pixel joins.
    ''' </summary>
    Private Shared Function CreateOutlinePath(ByVal B As Object, Optional ByVal Fuzzy As Single = 0.2F) As GraphicsPath
        Dim GrPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim Width As Integer = B.Width
        Dim Height As Integer = B.Height
        Dim bmpData As System.Drawing.Imaging.BitmapData = Nothing
        Try
            ' Locking as Format32bppArgb gives four bytes per pixel whatever the source format,
            ' which is the 4 passed to GetPixelColor below.
            bmpData = B.LockBits(New Rectangle(0, 0, Width, Height), System.Drawing.Imaging.ImageLockMode.[ReadOnly], System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            ' Sizing by Stride times Height copies the whole locked block, including any padding
            ' at the end of each row.
            Dim bmpPixels() As Byte = New Byte(bmpData.Stride * bmpData.Height - 1) {}
            System.Runtime.InteropServices.Marshal.Copy(bmpData.Scan0, bmpPixels, 0, bmpPixels.Length)
            Dim optionFuzzy As Single = Fuzzy
            optionFuzzy = If(optionFuzzy < 0, 0.0F, optionFuzzy)
            optionFuzzy = If(optionFuzzy > 1, 1.0F, optionFuzzy)
            Dim threshold As Integer = CInt(255.0F * optionFuzzy)
            Dim x As Integer
            Dim y As Integer
            For x = 0 To Width - 1
                For y = 0 To Height - 1
                    Dim sd As System.Drawing.Color = GetPixelColor(bmpPixels, New Point(x, y), B.Width, 4)
                    If sd.A >= threshold Then
                        ' Each kept pixel adds its own 1x1 rectangle, so the number of figures in
                        ' the path grows with the count of kept pixels.
                        GrPath.AddRectangle(New Rectangle(x, y, 1, 1))
                    End If
                Next
            Next
            B.UnlockBits(bmpData)
            bmpData = Nothing
        Catch ex As Exception
            ' On any exception the bits are unlocked if still locked. The exception is not
            ' rethrown, so the caller receives only the rectangles added before the failure.
            If bmpData IsNot Nothing Then
                B.UnlockBits(bmpData)
                bmpData = Nothing
            End If
        End Try
        Return GrPath
    End Function
#Region "字体图像"
End Class
Partial Public Class 图形图像
    ''' <summary>
    ''' Margins are kept boxed in Object fields and read back with CInt. After the parameterless
    ''' constructor the fields are Nothing, and CInt turns that into 0.
    ''' </summary>
    Public Class 切割边距

        ''' <summary>
        ''' Raised after every property set but never by the constructors, so initial values give no
        ''' notification.
        ''' </summary>
        Friend Event Update()

        Private _leftMargin As Object
        Private _topMargin As Object
        Private _rightMargin As Object
        Private _bottomMargin As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal L As Integer, ByVal t As Integer, ByVal r As Integer, ByVal B As Integer)
            _leftMargin = L
            _topMargin = t
            _rightMargin = r
            _bottomMargin = B
        End Sub

        Public Property Top As Integer
            Get
                Return CInt(_topMargin)
            End Get
            Set(ByVal value As Integer)
                _topMargin = value
                RaiseEvent Update()
            End Set
        End Property

        Public Property Left As Integer
            Get
                Return CInt(_leftMargin)
            End Get
            Set(ByVal value As Integer)
                _leftMargin = value
                RaiseEvent Update()
            End Set
        End Property

        Public Property Bottom As Integer
            Get
                Return CInt(_bottomMargin)
            End Get
            Set(ByVal value As Integer)
                _bottomMargin = value
                RaiseEvent Update()
            End Set
        End Property

        Public Property Right As Integer
            Get
                Return CInt(_rightMargin)
            End Get
            Set(ByVal value As Integer)
                _rightMargin = value
                RaiseEvent Update()
            End Set
        End Property

    End Class

    ''' <summary>
    ''' ReleaseResources only drops the references to the region and path. It does not call Dispose
    ''' on them, so their handles are freed only when those objects are finalized or disposed
    ''' elsewhere.
    ''' </summary>
    Public NotInheritable Class 形状和路径
        Implements System.IDisposable

        Friend _primaryResource As Object
        Private _secondaryResource As Object
        Private _lifetimeCount As Integer

        Private _disposed As Boolean

        ''' <summary>Holds the opaque region of a bitmap, its outline and the edge mode they were made with.</summary>
        Friend Sub New(ByVal region As Region, ByVal path As GraphicsPath, ByVal mode As Integer)
            _primaryResource = region
            _secondaryResource = path
            ' The mode argument is stored in _lifetimeCount and is not read again in this class.
            _lifetimeCount = mode
        End Sub

        Protected Sub ReleaseResources(ByVal disposing As Boolean)
            ' Check to see if Dispose has already been called.

            If Not (Me._disposed) Then
                ' If disposing equals true, dispose all managed resources.
                If (disposing) Then
                    ' Dispose managed resources.
                    _primaryResource = Nothing

                    _secondaryResource = Nothing

                End If
            End If
            ' Set even when disposing is False, so a later call does nothing.
            Me._disposed = True
        End Sub


#Region " IDisposable Support "
        ''' <summary>
        ''' Declared Friend, so code outside the assembly can reach it only through the IDisposable
        ''' interface.
        ''' </summary>
        Friend Sub Dispose() Implements System.IDisposable.Dispose
            ReleaseResources(True)
        End Sub
#End Region

    End Class
End Class
Partial Class CT图形图像

#Region "彩色文本和图像"
    <Serializable()>
    Partial Public Class 彩色文字图像

        Friend Event MouseInChValue As MouseInChValueEventHandler

        Private _LastLink As 链接
        Private _LastLinkEditor As 链接编辑
        Private _base64Mode As Boolean
        ''' <summary>
        ''' _ColorStart has no As clause of its own, so it takes the type of the next declarator and
        ''' is a Boolean, like _Underline.
        ''' </summary>
        Private _Bold As Boolean,
            _Color As System.Drawing.Color,
            _ColorStart,
            _Underline As Boolean
        Private _Link As Boolean
        Private _LinkEditor As Boolean
        Private _Italic As Boolean
        Private LinkList As System.Collections.Generic.List(Of 彩色文字图像.链接)
        Friend LinkEditorList As System.Collections.Generic.List(Of 彩色文字图像.链接编辑)
        Friend LinkImgList As System.Collections.Generic.List(Of 彩色文字图像.图像链接)
        Friend ChValueList As System.Collections.Generic.List(Of 彩色文字图像.数值调整)
        Private TextFont2 As System.Drawing.Font
        Private _绘制禁用颜色 As Boolean
        Private _FontStart As Boolean
        Private _LinkLineOffSet As Integer
        Public ReadOnly 块列表 As System.Collections.Generic.List(Of 彩色文字图像.文本块)

        Friend _文字透明度 As Single

        Private _链接下划线颜色 As System.Drawing.Color

#Region "字体阴影"
        ''' <summary>
        ''' Shadow settings (strength, offset, size) are kept together and read alongside the 绘制阴影
        ''' flag.
        ''' </summary>
        Private _阴影浓度 As Integer
        Private _阴影偏移量 As Point
        Private _阴影大小 As Integer
#End Region

        Private DS表格行居中对齐 As Boolean
        Private _ImgsRct As List(Of 图像信息)

        Private _LinkColor As Color
        Private _链接下划线 As _下划线

        Private 处理访问键符号1 As Boolean

        Private _禁用文本颜色 As Color

        ''' <summary>
        ''' Friend reference to the control that hosts the rendered text.
        ''' </summary>
        Friend 宿主 As Control

        Private _文字颜色 As Color
        Private _绘制描边 As Boolean
        Private _字符间距 As Integer
        Private _字符行距 As Integer
        Private _文字清晰度 As System.Drawing.Text.TextRenderingHint
        Private _图像清晰度 As System.Drawing.Drawing2D.SmoothingMode
        Private _画布尺寸 As Size
        Private _OutputText As String
        Friend 绘制阴影 As Boolean
        Private _Text2 As String
        Private _drawRegion As Rectangle
        Private _字体 As System.Drawing.Font

        Private _描边颜色 As System.Drawing.Color

        Private _LinkHoverColor As Color
        Private _SizeWidth As Integer
        Private _SizeHeight As Integer
        Private 最小宽度 As Integer
        Private 最小高度 As Integer
        Private _有换行 As Boolean
    End Class
#End Region

#End Region
End Class
End Namespace

Imports System.Drawing
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    ''' <summary>
    ''' 定义了一个矩形，包括它的宽度、高度、左上角的x坐标、y坐标。
    ''' </summary>
    Partial Public Structure 矩形

        ''' Y轴坐标，左上角为0
        Public Property Y As Integer
            Get
                Return _bounds.Y
            End Get
            Set
                _bounds.Y = value
            End Set
        End Property
        ''' 宽度
        Public Property Width As Integer
            Get
                Return _bounds.Width
            End Get
            Set
                _bounds.Width = value
            End Set
        End Property
        ''' 高度
        Public Property Height As Integer
            Get
                Return _bounds.Height
            End Get
            Set
                _bounds.Height = value
            End Set
        End Property
        Public Property Size As Size
            Get
                Return _bounds.Size
            End Get
            Set
                ' Only the size is replaced, and the top-left corner stays where it was.
                _bounds = New Rectangle(_bounds.X, _bounds.Y, value.Width, value.Height)
            End Set
        End Property
        ''' <summary>
        ''' 生成一个 System.Drawing.Rectangle
        ''' </summary>
        Public Function 生成Rectangle() As Rectangle
            Return New Rectangle(X, Y, Width, Height)
        End Function
        ''' <summary>
        ''' 生成一个 System.Drawing.RectangleF
        ''' </summary>
        Public Function 生成RectangleF() As RectangleF
            Return New Rectangle(X, Y, Width, Height)
        End Function
        ''' <summary>
        ''' 将 神扩展.矩形 转换为 System.Drawing.Rectangle
        ''' </summary>
        Public Shared Widening Operator CType(ByVal 源矩形 As 矩形) As Rectangle
            Return New Rectangle(源矩形.X, 源矩形.Y, 源矩形.宽度, 源矩形.高度)
        End Operator
        ''' <summary>
        ''' 将 神扩展.矩形 转换为 System.Drawing.RectangleF
        ''' </summary>
        Public Shared Widening Operator CType(ByVal 源矩形 As 矩形) As RectangleF
            Return New RectangleF(源矩形.X, 源矩形.Y, 源矩形.宽度, 源矩形.高度)
        End Operator
        ''' <summary>
        ''' 将 System.Drawing.Rectangle 转换为 神扩展.矩形
        ''' </summary>
        Public Shared Widening Operator CType(ByVal Rect As Rectangle) As 矩形
            Return New 矩形(Rect.X, Rect.Y, Rect.Width, Rect.Height)
        End Operator
        ''' <summary>
        ''' 将 System.Drawing.RectangleF 转换为 神扩展.矩形
        ''' </summary>
        Public Shared Widening Operator CType(ByVal Rect As RectangleF) As 矩形
            ' CInt rounds each field to the nearest integer, halves to even, so 2.5 becomes 2 and
            ' 3.5 becomes 4. Values outside the Integer range throw OverflowException.
            Return New 矩形(CInt(Rect.X), CInt(Rect.Y), CInt(Rect.Width), CInt(Rect.Height))
        End Operator
        ''' <summary>
        ''' 缩放(增量X,增量Y) 
        ''' </summary>
        ''' <param name="宽度缩放增量">宽度缩放增量</param>
        ''' <param name="高度缩放增量">高度缩放增量</param>
        Public Sub 缩放(ByVal 宽度缩放增量 As Integer, ByVal 高度缩放增量 As Integer)
            ' Inflate moves each edge outward by the given amount, so width and height change by
            ' twice the increment. Negative values shrink the rectangle.
            _bounds.Inflate(宽度缩放增量, 高度缩放增量)
        End Sub
        ''' <summary>
        ''' 缩放 (尺寸增量)
        ''' </summary>
        ''' <param name="缩放增量">尺寸增量</param>
        Public Sub 缩放(ByVal 缩放增量 As 尺寸)
            ' A 尺寸 of Nothing throws when its fields are read.
            _bounds.Inflate(缩放增量.宽度, 缩放增量.高度)
        End Sub
        ''' <summary>
        ''' 缩放 
        ''' </summary>
        ''' <param name="宽度缩放比例">宽度缩放比例</param>
        ''' <param name="高度缩放比例">高度缩放比例</param>
        Public Sub 缩放(ByVal 宽度缩放比例 As Single, ByVal 高度缩放比例 As Single)
            ' The width and height are multiplied by the ratios, and the top-left corner stays in
            ' place. For example, width 100 with ratio 0.5 gives width 50. CInt rounds halves to even.
            _bounds.Size = New Size(CInt(_bounds.Width * 宽度缩放比例), CInt(_bounds.Height * 高度缩放比例))
        End Sub
        ''' <summary>
        ''' 判断坐标是否在矩形内
        ''' </summary>
        Public Function 包含坐标(ByVal 像素坐标 As 坐标) As Boolean
            ' Contains includes the left and top edges but excludes the right and bottom ones. A
            ' 坐标 of Nothing fails in the conversion to Point.
            Return _bounds.Contains(像素坐标)
        End Function
        ''' <summary>
        ''' 判断坐标是否在矩形内
        ''' </summary>
        Public Function 包含坐标(ByVal 像素坐标 As Point) As Boolean
            Return _bounds.Contains(像素坐标)
        End Function
        ''' <summary>
        ''' 替换 
        ''' </summary>
        Public Sub 替换为交集(ByVal 目标矩形 As 矩形)
            ' If the rectangles do not overlap, the bounds become empty (0, 0, 0, 0), and the
            ' original position is lost.
            _bounds.Intersect(目标矩形.生成Rectangle())
        End Sub
        ''' <summary>
        ''' 替换为 
        ''' </summary>
        Public Sub 替换为交集(ByVal 目标矩形 As Rectangle)
            _bounds.Intersect(目标矩形)
        End Sub
        ''' <summary>
        ''' 判断是否与指定矩形相交
        ''' </summary>
        Public Function 与此交集(ByVal 目标矩形 As 矩形) As Boolean
            ' Rectangles that only share an edge do not count as intersecting.
            Return _bounds.IntersectsWith(目标矩形)
        End Function
        ''' <summary>
        ''' 判断是否与指定矩形相交
        ''' </summary>
        Public Function 与此交集(ByVal 目标矩形 As Rectangle) As Boolean
            Return _bounds.IntersectsWith(目标矩形)
        End Function
        ''' <summary>
        ''' 相对偏移
        ''' </summary>
        Public Sub 偏移(ByVal X方向偏移量 As Integer, ByVal Y方向偏移量 As Integer)
            _bounds.Offset(X方向偏移量, Y方向偏移量)
        End Sub
        ''' <summary>
        ''' 相对偏移
        ''' </summary>
        Public Sub 偏移(ByVal 偏移量 As Point)
            _bounds.Offset(偏移量)
        End Sub

        ''' <summary>
        ''' 相对偏移
        ''' </summary>
        Public Sub 偏移(ByVal 偏移量 As 坐标)
            _bounds.Offset(偏移量)
        End Sub
        ''' <summary>
        ''' 判断是否包含这个坐标
        ''' </summary>
        Public Function 包含指定坐标(ByVal 坐标 As Point) As Boolean
            Return New Rectangle(Me.X, Me.Y, Me.Width, Me.Height).Contains(坐标)
        End Function
        ''' <summary>
        ''' 判断是否包含这个坐标
        ''' </summary>
        Public Function 包含指定坐标(ByVal 坐标 As 坐标) As Boolean
            Return New Rectangle(Me.X, Me.Y, Me.Width, Me.Height).Contains(坐标)
        End Function
        ''' <summary>
        ''' 判断是否包含这个坐标
        ''' </summary>
        Public Function 包含指定坐标(ByVal 坐标 As PointF) As Boolean
            ' As with the integer overloads, points on the right or bottom edge are not contained.
            Return New RectangleF(Me.X, Me.Y, Me.Width, Me.Height).Contains(坐标)
        End Function
    End Structure
    ''' <summary>
    ''' 表示一组笛卡尔二维坐标系中的 x 和 y 坐标
    ''' </summary>
    Public Class 坐标
        ''' <summary>
        ''' 水平坐标
        ''' </summary>
        Public X As Integer
        ''' <summary>
        ''' 垂直坐标
        ''' </summary>
        Public Y As Integer


#Region "ToString"
        Public Overrides Function ToString() As String
            ' For example, X=3 and Y=-4 gives "X=3, Y=-4".
            Return String.Format("X={0}, Y={1}", X, Y)
        End Function
#End Region

#Region "构造函数"
        ''' <summary>
        ''' Both coordinates stay 0 until they are assigned.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' 初始化 神扩展.坐标 类的新实例
        ''' </summary>
        Public Sub New(ByVal X As Integer, ByVal Y As Integer)
            Me.X = X
            Me.Y = Y
        End Sub
#End Region

#Region "类型转换"
        ''' <summary>
        ''' Point 到 神扩展.坐标 的隐式类型转换
        ''' </summary>
        Public Shared Widening Operator CType(ByVal P As Point) As 坐标
            ' The result is a separate object, so later changes to it do not affect the source
            ' Point.
            Return New 坐标(P.X, P.Y)
        End Operator
        ''' <summary>
        ''' 神扩展.坐标 到 System.Drawing.Point 的隐式类型转换
        ''' </summary>
        Public Shared Widening Operator CType(ByVal P As 坐标) As Point
            Return New Point(P.X, P.Y)
        End Operator
        ''' <summary>
        ''' 神扩展.坐标 到 System.Drawing.PointF 的隐式类型转换
        ''' </summary>
        Public Shared Widening Operator CType(ByVal P As 坐标) As PointF
            Return New PointF(P.X, P.Y)
        End Operator
#End Region

#Region "偏移"

        ''' <summary>
        ''' 偏移获得新的坐标
        ''' </summary>
        ''' <param name="偏移X">X方向偏移</param>
        ''' <param name="偏移Y">Y方向偏移</param>
        Public Function 偏移(ByVal 偏移X As Integer, ByVal 偏移Y As Integer) As 坐标
            ' 坐标 is a reference type, so this returns a new instance and leaves the current one
            ' unchanged.
            Return New 坐标(Me.X + 偏移X, Me.Y + 偏移Y)
        End Function

        ''' <summary>
        ''' 偏移获得新的坐标
        ''' </summary>
        ''' <param name="偏移量">X,Y方向偏移</param>
        Public Function 偏移(ByVal 偏移量 As Point) As 坐标
            Return New 坐标(Me.X + 偏移量.X, Me.Y + 偏移量.Y)
        End Function
        ''' <summary>
        ''' 偏移获得新的坐标
        ''' </summary>
        ''' <param name="偏移量">X,Y方向偏移</param>
        Public Function 偏移(ByVal 偏移量 As 坐标) As 坐标
            Return New 坐标(Me.X + 偏移量.X, Me.Y + 偏移量.Y)
        End Function
#End Region

#Region "魔术方法"
        ''' <summary>
        ''' 水平坐标
        ''' </summary>
        Public Property 左边 As Integer
            Get
                Return X
            End Get
            Set(value As Integer)
                X = value
            End Set
        End Property
        ''' <summary>
        ''' 垂直坐标
        ''' </summary>
        Public Property 上边 As Integer
            Get
                Return Y
            End Get
            Set(value As Integer)
                Y = value
            End Set
        End Property

        ''' <summary>
        ''' 加法
        ''' </summary>
        Public Shared Operator +(ByVal A As 坐标, ByVal B As 坐标) As 坐标
            ' Operands are never modified. A Nothing operand throws NullReferenceException.
            Return New 坐标(A.X + B.X, A.Y + B.Y)
        End Operator
        ''' <summary>
        ''' 减法
        ''' </summary>
        Public Shared Operator -(ByVal A As 坐标, ByVal B As 坐标) As 坐标
            Return New 坐标(A.X - B.X, A.Y - B.Y)
        End Operator
        ''' <summary>
        ''' 乘法
        ''' </summary>
        Public Shared Operator *(ByVal A As 坐标, ByVal B As 坐标) As 坐标
            Return New 坐标(A.X * B.X, A.Y * B.Y)
        End Operator
        ''' <summary>
        ''' 除法
        ''' </summary>
        Public Shared Operator /(ByVal A As 坐标, ByVal B As 坐标) As 坐标
            ' "/" divides as floating point and CInt rounds halves to even: 7/2 gives 4 and 5/2
            ' gives 2. A zero divisor yields infinity or NaN, and CInt then throws
            ' OverflowException.
            Return New 坐标(CInt(A.X / B.X), CInt(A.Y / B.Y))
        End Operator
        ''' <summary>
        ''' 整数除法
        ''' </summary>
        Public Shared Operator \(ByVal A As 坐标, ByVal B As 坐标) As 坐标
            ' Integer division truncates toward zero, so -7\2 gives -3. A zero divisor throws
            ' DivideByZeroException.
            Return New 坐标(A.X \ B.X, A.Y \ B.Y)
        End Operator

        ''' <summary>
        ''' 加法
        ''' </summary>
        Public Shared Operator +(ByVal A As 坐标, ByVal B As Point) As 坐标
            Return New 坐标(A.X + B.X, A.Y + B.Y)
        End Operator
        ''' <summary>
        ''' 减法
        ''' </summary>
        Public Shared Operator -(ByVal A As 坐标, ByVal B As Point) As 坐标
            Return New 坐标(A.X - B.X, A.Y - B.Y)
        End Operator
        ''' <summary>
        ''' 乘法
        ''' </summary>
        Public Shared Operator *(ByVal A As 坐标, ByVal B As Point) As 坐标
            Return New 坐标(A.X * B.X, A.Y * B.Y)
        End Operator
        ''' <summary>
        ''' 除法
        ''' </summary>
        Public Shared Operator /(ByVal A As 坐标, ByVal B As Point) As 坐标
            ' Rounds like the 坐标 overload: 7/2 gives 4, 5/2 gives 2, and a zero component throws
            ' OverflowException from CInt.
            Return New 坐标(CInt(A.X / B.X), CInt(A.Y / B.Y))
        End Operator
        ''' <summary>
        ''' 整数除法
        ''' </summary>
        Public Shared Operator \(ByVal A As 坐标, ByVal B As Point) As 坐标
            ' Truncates toward zero, and a zero component of B throws DivideByZeroException.
            Return New 坐标(A.X \ B.X, A.Y \ B.Y)
        End Operator
#End Region
    End Class
    ''' <summary>
    ''' 尺寸
    ''' </summary>
    Partial Public Class 尺寸

        Public Overrides Function ToString() As String
            Return String.Format("宽度={0}, 高度={1}", 宽度, 高度)
        End Function
        ''' <summary>
        ''' 初始化 神扩展.尺寸 类的新实例
        ''' </summary>
        Public Sub New()

        End Sub
    End Class
End Module
End Namespace

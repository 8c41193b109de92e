Imports System.Drawing.Drawing2D
Imports System.Drawing.Text


Namespace TY
''' <summary>
''' GDI+ helpers that draw straight onto a Graphics supplied by the caller: text, lines, ellipses,
''' rectangles and a grid table, plus conversions between ARGB numbers, hex text and comma-joined
''' text. Each drawing call creates its own pen, brush or font and disposes it before returning, so
''' no drawing object is kept between calls. 绘制表格 stores its settings in properties and draws only
''' when 绘制 is called, using whichever canvas was assigned before that call. Only 画圆形 changes a
''' setting on the caller's Graphics, and that change stays in effect after the call returns.
''' </summary>
Public Module TYGDI
    ''' <summary>
    ''' Measures with the caller's font and returns width and height as one "width,height" string
    ''' rather than a SizeF, so callers must split on the comma and parse the two numbers back.
    ''' </summary>
    Function 计算字符串所需大小(画布 As Graphics, 字体字号 As Font, 内容 As String) As String
        Dim 文字尺寸 As Drawing.SizeF = 画布.MeasureString(内容, 字体字号)
        Return 文字尺寸.Width & "," & 文字尺寸.Height
    End Function

    ''' <summary>
    ''' 画布 has no default and must be set before 绘制, which reads every property at the moment it
    ''' runs; a change made later shows only on the next 绘制.
    ''' </summary>
    Public Class 绘制表格

        Private Property 画布_ As Graphics


        ''' <summary>
        ''' The defaults give a 200 by 40 table at (10, 10) with one-pixel gray lines, two rows and
        ''' one column, which is a box split by one horizontal line.
        ''' </summary>
        Private Property 边框颜色_ As Color = Color.Gray


        Private Property 线条颜色_ As Color = Color.Gray


        Private Property 边框像素_ As Integer = 1


        Private Property 线条像素_ As Integer = 1


        Private Property 起始位置X_ As Integer = 10


        Private Property 起始位置Y_ As Integer = 10


        Private Property 表宽_ As Integer = 200


        Private Property 表高_ As Integer = 40


        Private Property 行数_ As Integer = 2


        Private Property 列数_ As Integer = 1

        Public Property 画布 As Graphics
            Get
                Return 画布_
            End Get
            Set(value As Graphics)
                画布_ = value
            End Set
        End Property

        Public Property 边框颜色 As Color
            Get
                Return 边框颜色_
            End Get
            Set(value As Color)
                边框颜色_ = value
            End Set
        End Property

        Public Property 线条颜色 As Color
            Get
                Return 线条颜色_
            End Get
            Set(value As Color)
                线条颜色_ = value
            End Set
        End Property

        Public Property 边框像素 As Integer
            Get
                Return 边框像素_
            End Get
            Set(value As Integer)
                边框像素_ = value
            End Set
        End Property

        Public Property 线条像素 As Integer
            Get
                Return 线条像素_
            End Get
            Set(value As Integer)
                线条像素_ = value
            End Set
        End Property

        Public Property 起始位置X As Integer
            Get
                Return 起始位置X_
            End Get
            Set(value As Integer)
                起始位置X_ = value
            End Set
        End Property

        Public Property 起始位置Y As Integer
            Get
                Return 起始位置Y_
            End Get
            Set(value As Integer)
                起始位置Y_ = value
            End Set
        End Property

        Public Property 表宽 As Integer
            Get
                Return 表宽_
            End Get
            Set(value As Integer)
                表宽_ = value
            End Set
        End Property

        Public Property 表高 As Integer
            Get
                Return 表高_
            End Get
            Set(value As Integer)
                表高_ = value
            End Set
        End Property

        Public Property 行数 As Integer
            Get
                Return 行数_
            End Get
            Set(value As Integer)
                行数_ = value
            End Set
        End Property

        Public Property 列数 As Integer
            Get
                Return 列数_
            End Get
            Set(value As Integer)
                列数_ = value
            End Set
        End Property

        ''' <summary>
        ''' The inner lines are drawn first and the border last, so the border paints over their
        ''' ends; the loops draw only the 行数 - 1 and 列数 - 1 inner lines.
        ''' </summary>
        Sub 绘制()
            ' / is floating division, rounded into an Integer: 40 / 2 gives rows 20 high, and 200
            ' / 3 = 66.67 becomes 67, which puts lines at +67 and +134 and leaves the last column
            ' 66 wide. A count of 0 gives an infinite quotient, and converting that to Integer
            ' throws.
            Dim 行高 As Integer = 表高 / 行数
            Dim 列宽 As Integer = 表宽 / 列数
            ' Inner lines and border use separate pens, so their colours and widths can differ.
            Dim 线条像笔 = New Pen(线条颜色, 线条像素)
            Dim 边框像笔 As Pen

            '画横线
            For i As Integer = 1 To 行数 - 1
                画布.DrawLine(线条像笔, 起始位置X, 起始位置Y + 行高 * i, 起始位置X + 表宽, 起始位置Y + 行高 * i)
            Next

            '画竖线
            For i As Integer = 1 To 列数 - 1
                画布.DrawLine(线条像笔, 起始位置X + 列宽 * i, 起始位置Y, 起始位置X + 列宽 * i, 起始位置Y + 表高)
            Next

            '释放指定资源
            线条像笔.Dispose()

            '画边框
            边框像笔 = New Pen(边框颜色, 边框像素)
            画布.DrawRectangle(边框像笔, 起始位置X, 起始位置Y, 表宽, 表高)
            '释放指定资源
            边框像笔.Dispose()


        End Sub
    End Class

    ''' <summary>
    ''' 用Argb函数来设置颜色的Alpha, Red, Green与Blue等四个元素
    ''' </summary>
    ''' <param name="A">A值用于指定色彩的透明度 0为完全透明、255为完全不透明。</param>
    ''' <param name="R">R、G与B值用于决定指定该颜色个别元素	的强度，0是最弱、255是最强的。</param>
    ''' <param name="G"></param>
    ''' <param name="B"></param>
    ''' <returns></returns>
    Function ARGB转Color(A As Integer, R As Integer, G As Integer, B As Integer) As System.Drawing.Color
        ' FromArgb throws ArgumentException if any value is outside 0 to 255.
        ARGB转Color = Drawing.Color.FromArgb(A, R, G, B)
    End Function

    Function 十六进制色值转Color(十六进制色值 As String) As System.Drawing.Color
        ' The # is added here, so callers pass only the digits: "FF8000" becomes "#FF8000".
        Return System.Drawing.ColorTranslator.FromHtml("#" & 十六进制色值)
    End Function

    ''' <summary>
    ''' 返回A、R、G、B(四个大小)
    ''' </summary>
    ''' <param name="颜色"></param>
    ''' <returns></returns>
    Function Color转ARGB(颜色 As System.Drawing.Color)
        ' No return type is declared, so the result is an Object holding text such as
        ' "255,0,128,255" in A, R, G, B order; splitting it gives the four inputs of ARGB转Color.
        Color转ARGB = 颜色.A & "," & 颜色.R & "," & 颜色.G & "," & 颜色.B
    End Function
    ''' <summary>
    ''' 文字输出
    ''' </summary>
    ''' <param name="画布"></param>
    ''' <param name="内容"></param>
    ''' <param name="字体颜色"></param>
    ''' <param name="字体">支持安装系统里面的所有字体的名称,比如:微软雅黑</param>
    ''' <param name="字号"></param>
    ''' <param name="位置X"></param>
    ''' <param name="位置Y"></param>
    Sub 文字输出(画布 As Graphics, 内容 As String, 字体颜色 As System.Drawing.Color, 字体 As String, 字号 As Integer, 位置X As Integer, 位置Y As Integer)
        'FontFamily.GenericSerif、FontFamily.GenericSansSerif、FontFamily.GenericMonospace
        Dim 颜色笔刷 = New SolidBrush(字体颜色)
        Dim 字体对象 = New Font(字体, 字号)
        ' The point is the top-left corner of the text's layout box, not its baseline.
        Dim 开始位置 = New PointF(位置X, 位置Y)
        '将描绘的字符串放置位置
        画布.DrawString(内容, 字体对象, 颜色笔刷, 开始位置)
        颜色笔刷.Dispose()
        字体对象.Dispose()
    End Sub


    ''' <summary>
    ''' 画线 X1和Y1是起点  X2和Y2是终点
    ''' </summary>
    ''' <param name="画布"></param>
    ''' <param name="颜色"></param>
    ''' <param name="线条像素">建议设置成1 粗一点 设置成3或者4.设置成10都是平的如果想要有立体感 设置为3比较合适，不能大于8，大于8就是平的</param>
    ''' <param name="X1"></param>
    ''' <param name="Y1">注意如果y2y1相同可能有点不清晰</param>
    ''' <param name="X2"></param>
    ''' <param name="Y2"></param>
    Public Sub 画直线(画布 As Graphics, 颜色 As Color, 线条像素 As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer)
        Dim pn As Pen = New Pen(颜色, 线条像素)
        画布.DrawLine(pn, X1, Y1, X2, Y2)
        pn.Dispose()
    End Sub

    ''' <summary>
    ''' 画圆形(X2,Y2是正方形的宽度和高度)
    ''' </summary>
    ''' <param name="画布"></param>
    ''' <param name="颜色"></param>
    ''' <param name="线条像素"></param>
    ''' <param name="X1"></param>
    ''' <param name="Y1"></param>
    ''' <param name="X2"></param>
    ''' <param name="Y2"></param>
    Public Sub 画圆形(画布 As Graphics, 颜色 As Color, 线条像素 As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer)
        画布.SmoothingMode = SmoothingMode.AntiAlias '使圆滑
        ' AntiAlias stays set on the caller's Graphics after this returns, so later drawing on
        ' that canvas is smoothed too. X2 and Y2 are the bounding box's width and height: equal
        ' values give a circle, unequal ones an ellipse.
        Dim pn As Pen = New Pen(颜色, 线条像素)
        画布.DrawEllipse(pn, X1, Y1, X2, Y2)
        pn.Dispose()
    End Sub

    ''' <summary>
    ''' 画矩形(X2,Y2是正方形的宽度和高度)
    ''' </summary>
    ''' <param name="画布"></param>
    ''' <param name="颜色"></param>
    ''' <param name="线条像素"></param>
    ''' <param name="X1">左上角的X坐标</param>
    ''' <param name="Y1">左上角的Y坐标</param>
    ''' <param name="X2">矩形的宽度</param>
    ''' <param name="Y2">矩形的高度</param>
    Public Sub 画矩形(画布 As Graphics, 颜色 As Color, 线条像素 As Integer, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer)
        ' The pen is centred on the outline, so a width of 4 puts 2 pixels inside and 2 outside
        ' the rectangle.
        Dim pn As Pen = New Pen(颜色, 线条像素)
        画布.DrawRectangle(pn, X1, Y1, X2, Y2)
        pn.Dispose()
    End Sub
End Module
End Namespace

' Defines a mutable integer width-and-height type, a small index-and-decimal pair, and a class
' holding shared Color fields with Chinese names. The size type converts implicitly to and from
' System.Drawing.Size and overloads arithmetic so that each operation works on width and height
' separately and returns a new instance. Each arithmetic operator has one overload taking another
' 尺寸 and one taking a Size on the right. The color fields are plain shared variables, so every
' part of the program reads and writes the same values.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    Partial Public Class 尺寸
        ''' <summary>
        ''' Both fields are public and writable, and 尺寸 is a class, so two variables holding the
        ''' same instance see each other's changes; the operators below never modify their operands.
        ''' </summary>
        Public 宽度 As Integer
        Public 高度 As Integer

        Public Sub New(ByVal 宽 As Integer, ByVal 高 As Integer)
            宽度 = 宽
            高度 = 高
        End Sub


        ''' <summary>
        ''' The conversion is widening, so a Size can be passed or assigned where a 尺寸 is expected
        ''' without an explicit cast, and a new object is built each time.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal P As System.Drawing.Size) As 尺寸
            Return New 尺寸(P.Width, P.Height)
        End Operator

        ''' <summary>
        ''' Dereferences P, so converting a Nothing 尺寸 to Size throws NullReferenceException instead
        ''' of yielding an empty Size.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal P As 尺寸) As System.Drawing.Size
            Return New System.Drawing.Size(P.宽度, P.高度)
        End Operator

        ''' <summary>
        ''' Width is added to width and height to height; with VB's default integer overflow
        ''' checking, a sum beyond the Integer range raises OverflowException.
        ''' </summary>
        Public Shared Operator +(ByVal A As 尺寸, ByVal B As 尺寸) As 尺寸
            Return New 尺寸(A.宽度 + B.宽度, A.高度 + B.高度)
        End Operator

        Public Shared Operator -(ByVal A As 尺寸, ByVal B As 尺寸) As 尺寸
            Return New 尺寸(A.宽度 - B.宽度, A.高度 - B.高度)
        End Operator

        ''' <summary>
        ''' The product is taken component by component, not as an area: (3,4)*(2,5) gives (6,20).
        ''' </summary>
        Public Shared Operator *(ByVal A As 尺寸, ByVal B As 尺寸) As 尺寸
            Return New 尺寸(A.宽度 * B.宽度, A.高度 * B.高度)
        End Operator

        Public Shared Operator /(ByVal A As 尺寸, ByVal B As 尺寸) As 尺寸
            ' / yields Double, and CInt then rounds to the nearest integer, with ties going to the
            ' even value: (7,5)/(2,2) gives 3.5 and 2.5, which become (4,2). A zero divisor gives
            ' Infinity or NaN, and CInt rejects both with OverflowException.
            Return New 尺寸(CInt(A.宽度 / B.宽度), CInt(A.高度 / B.高度))
        End Operator

        Public Shared Operator \(ByVal A As 尺寸, ByVal B As 尺寸) As 尺寸
            ' Integer division truncates toward zero, so (7,-7)\(2,2) gives (3,-3); a zero
            ' component in B throws DivideByZeroException, unlike the / operator above.
            Return New 尺寸(A.宽度 \ B.宽度, A.高度 \ B.高度)
        End Operator


        ''' <summary>
        ''' Only a Size on the right has its own overloads; a Size on the left matches the 尺寸-and-尺寸
        ''' operators through the widening conversion.
        ''' </summary>
        Public Shared Operator +(ByVal A As 尺寸, ByVal B As System.Drawing.Size) As 尺寸
            Return New 尺寸(A.宽度 + B.Width, A.高度 + B.Height)
        End Operator

        Public Shared Operator -(ByVal A As 尺寸, ByVal B As System.Drawing.Size) As 尺寸
            Return New 尺寸(A.宽度 - B.Width, A.高度 - B.Height)
        End Operator

        Public Shared Operator *(ByVal A As 尺寸, ByVal B As System.Drawing.Size) As 尺寸
            Return New 尺寸(A.宽度 * B.Width, A.高度 * B.Height)
        End Operator

        Public Shared Operator /(ByVal A As 尺寸, ByVal B As System.Drawing.Size) As 尺寸
            ' Uses the same Double division and banker's rounding as the 尺寸 overload, so
            ' (9,3)/Size(2,2) gives (4,2).
            Return New 尺寸(CInt(A.宽度 / B.Width), CInt(A.高度 / B.Height))
        End Operator

        Public Shared Operator \(ByVal A As 尺寸, ByVal B As System.Drawing.Size) As 尺寸
            Return New 尺寸(A.宽度 \ B.Width, A.高度 \ B.Height)
        End Operator
    End Class

    ''' <summary>
    ''' Being a Structure, each copy carries its own index and value, so changing a copy leaves the
    ''' original unchanged; Friend keeps the type inside this assembly.
    ''' </summary>
    Friend Structure 排序因子
        Public 序号 As System.Int32
        Public 数值 As System.Decimal
    End Structure

    Partial Public Class 中文颜色
        ''' <summary>
        ''' None of these fields is ReadOnly or set here, so each starts as the default Color value,
        ''' and any assignment changes it for every caller in the process.
        ''' </summary>
        Public Shared 透明色 As Color
        Public Shared 爱丽丝蓝色 As Color
        Public Shared 仿古白色 As Color
        Public Shared 湖绿色 As Color
        Public Shared 海洋蓝色 As Color
        Public Shared 蔚蓝色 As Color
        Public Shared 米色 As Color
        Public Shared 乳白色 As Color
        Public Shared 黑色 As Color
        Public Shared 杏仁白色 As Color
        Public Shared 蓝色 As Color
        Public Shared 紫罗兰色 As Color
        Public Shared 棕色 As Color
        Public Shared 木头色 As Color
        Public Shared 军蓝色 As Color
        Public Shared 淡黄色 As Color
        Public Shared 巧克力色 As Color
        Public Shared 珊瑚色 As Color
        Public Shared 矢车菊蓝色 As Color
        Public Shared 米绸色 As Color
        Public Shared 赤红色 As Color
        Public Shared 青色 As Color
        Public Shared 深蓝色 As Color
        Public Shared 深青色 As Color
        Public Shared 暗金色 As Color
        Public Shared 深灰色 As Color
        Public Shared 深绿色 As Color
        Public Shared 黑暗卡其色 As Color
        Public Shared 深洋红色 As Color
        Public Shared 深橄榄绿色 As Color
        Public Shared 深橙色 As Color
        Public Shared 暗兰花色 As Color
        Public Shared 深红色 As Color
        Public Shared 黑鲑鱼色 As Color
        Public Shared 深海绿色 As Color
        Public Shared 黑暗石板蓝色 As Color
        Public Shared 深板岩灰色 As Color
        Public Shared 深蓝绿色 As Color
        Public Shared 暗紫色 As Color
        Public Shared 深粉红色 As Color
        Public Shared 深天蓝色 As Color
        Public Shared 暗灰色 As Color
        Public Shared 道奇蓝色 As Color
        Public Shared 耐火砖色 As Color
        Public Shared 花白色 As Color
        Public Shared 森林绿色 As Color
        Public Shared 紫红色 As Color
        Public Shared 淡灰色 As Color
        Public Shared 幽灵白色 As Color
        Public Shared 金色 As Color
        Public Shared 金毛色 As Color
        Public Shared 灰色 As Color
        Public Shared 绿色 As Color
        Public Shared 绿黄色 As Color
        Public Shared 甘露色 As Color
        Public Shared 亮粉色 As Color
        Public Shared 印度红色 As Color
        Public Shared 靛青色 As Color
        Public Shared 象牙色 As Color
        Public Shared 黄褐色 As Color
        Public Shared 薰衣草色 As Color
        Public Shared 薰衣草腮红色 As Color
        Public Shared 草坪绿色 As Color
        Public Shared 柠檬雪纺色 As Color
        Public Shared 浅蓝色 As Color
        Public Shared 轻珊瑚色 As Color
        Public Shared 浅青色 As Color
        Public Shared 浅金黄色 As Color
        Public Shared 浅灰色 As Color
        Public Shared 浅绿色 As Color
        Public Shared 浅粉红色 As Color
        Public Shared 淡鲑鱼色 As Color
        Public Shared 浅海绿色 As Color
        Public Shared 浅天蓝色 As Color
        Public Shared 浅板岩灰色 As Color
        Public Shared 浅钢蓝色 As Color
        Public Shared 浅黄色 As Color
        Public Shared 酸橙色 As Color
        Public Shared 柠檬绿色 As Color
        Public Shared 亚麻色 As Color
        Public Shared 品红色 As Color
        Public Shared 栗色 As Color
        Public Shared 中海蓝宝石色 As Color
        Public Shared 中蓝色 As Color
        Public Shared 中兰花色 As Color
        Public Shared 中紫色 As Color
        Public Shared 中海绿色 As Color
        Public Shared 中号SlateBlue色 As Color
        Public Shared 中春绿色 As Color
        Public Shared 中绿松石色 As Color
        Public Shared 中紫红色 As Color
        Public Shared 午夜蓝色 As Color
        Public Shared 薄荷色 As Color
        Public Shared 浅玫瑰色 As Color
        Public Shared 莫卡辛皮革色 As Color
        Public Shared 纳瓦霍白色 As Color
        Public Shared 海军蓝色 As Color
        Public Shared 旧织物色 As Color
        Public Shared 橄榄色 As Color
        Public Shared 亚橄榄色 As Color
        Public Shared 橙子色 As Color
        Public Shared 橙红色 As Color
        Public Shared 兰花色 As Color
        Public Shared 枯萎鼠尾草色 As Color
        Public Shared 淡绿色 As Color
        Public Shared 淡青绿色 As Color
        Public Shared 浅紫红色 As Color
        Public Shared 木瓜蒂色 As Color
        Public Shared 桃红色 As Color
        Public Shared 土黄色 As Color
        Public Shared 粉色 As Color
        Public Shared 梅红色 As Color
        Public Shared 粉蓝色 As Color
        Public Shared 紫色 As Color
        Public Shared 红色 As Color
        Public Shared 玫瑰褐色 As Color
        Public Shared 宝蓝色 As Color
        Public Shared 马鞍棕色 As Color
        Public Shared 三文鱼红色 As Color
        Public Shared 沙土褐色 As Color
        Public Shared 海绿色 As Color
        Public Shared 海贝壳色 As Color
        Public Shared 赭色 As Color
        Public Shared 银色 As Color
        Public Shared 天蓝色 As Color
        Public Shared 板岩蓝色 As Color
        Public Shared 板岩灰色 As Color
        Public Shared 雪白色 As Color
        Public Shared 春天绿色 As Color
        Public Shared 钢蓝色 As Color
        Public Shared 棕褐色 As Color
        Public Shared 蓝绿色 As Color
        Public Shared 蓟色 As Color
        Public Shared 番茄色 As Color
        Public Shared 绿松石色 As Color
        Public Shared 绛紫色 As Color
        Public Shared 小麦黄色 As Color
        Public Shared 白色 As Color
        Public Shared 白烟色 As Color
        Public Shared 黄色 As Color
        Public Shared 黄绿色 As Color
    End Class
End Module
End Namespace

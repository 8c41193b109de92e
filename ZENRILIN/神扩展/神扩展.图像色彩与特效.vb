Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports ZENRILIN.图形.图形图像
Imports ZENRILIN.图形.图形图像.基础.ImageFilters


Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "亮度、色彩调整"
    ''' <summary>
    ''' 调整位图的亮度
    ''' </summary>
    ''' <param name="要调整亮度的图像">要调整亮度的图像</param>
    <Extension()> Public Function 更改亮度(要调整亮度的图像 As Bitmap, 亮度值_负128到128 As Integer) As Bitmap
        ' Work on a clone so the caller's bitmap is left unchanged. The clone is what gets
        ' adjusted and returned, and the caller owns and disposes it.
        Dim N As Bitmap = 要调整亮度的图像.克隆副本
        CT图形图像.AdjustBrightness(N, 亮度值_负128到128)
        Return N
    End Function
    ''' <summary>
    ''' 反色处理
    ''' </summary>
    ''' <param name="要应用反色特效的图像">要应用反色特效的图像</param>
    <Extension()> Public Function 反色(要应用反色特效的图像 As Bitmap) As Bitmap
        Dim N As Bitmap = 要应用反色特效的图像.克隆副本
        应用反色(N)
        Return N
    End Function
    ''' <summary>
    ''' 将图像中的一个颜色替换成另一个颜色 色彩容差百分比: 表示色彩数值的容许误差 处理透明通道: 是否包含透明通道
    ''' </summary>
    ''' <param name="要应用替换颜色的图像">要应用替换颜色的图像</param>
    ''' <param name="选定的颜色">选定的颜色</param>
    ''' <param name="替换成颜色">替换成颜色</param>
    ''' <param name="处理透明通道">是否包含透明通道</param>
    <Extension()> Public Function 替换颜色(要应用替换颜色的图像 As Bitmap, 选定的颜色 As Color, 替换成颜色 As Color, Optional 色彩容差百分比 As Double = 0, Optional 处理透明通道 As Boolean = False) As Bitmap
        ' The copy is forced to Format32bppArgb whatever the source format, so the replacement
        ' always runs on 32-bit pixels that have an alpha channel. The rectangle covers the whole
        ' image.
        Dim 图像 As Bitmap = 要应用替换颜色的图像.克隆副本(New Rectangle(0, 0, 要应用替换颜色的图像.宽度, 要应用替换颜色的图像.高度), PixelFormat.Format32bppArgb)
        应用替换颜色(图像, 选定的颜色, 替换成颜色, 色彩容差百分比, 处理透明通道)
        Return 图像
    End Function
    ''' <summary>
    ''' 保留色彩通道
    ''' </summary>
    ''' <param name="要应用保留色彩通道特效的图像">要应用保留色彩通道特效的图像</param>
    <Extension()> Public Function 保留色彩通道(要应用保留色彩通道特效的图像 As Bitmap, 要保留的色彩通道 As 图形图像.色彩通道) As Bitmap
        Dim N As Bitmap = 要应用保留色彩通道特效的图像.克隆副本
        应用保留色彩通道(N, 要保留的色彩通道)
        Return N
    End Function
    ''' <summary>
    ''' 调整色调 向参考图像的颜色靠近
    ''' </summary>
    ''' <param name="要调整色调的图像">要调整色调的图像</param>
    ''' <param name="参考图">
    ''' 参考图
    ''' </param>
    <Extension()> Public Function 调整色调为参考图像的最佳匹配度(要调整色调的图像 As Bitmap, 参考图 As Bitmap) As Bitmap
        ' The reference image is only passed through here; only the clone of the first image is
        ' adjusted.
        Dim N As Bitmap = 要调整色调的图像.克隆副本
        N.调整色调为参考图像的最佳匹配色调(参考图)
        Return N
    End Function

    ''' <summary>
    ''' 调整图像色调
    ''' </summary>
    ''' <param name="要调整色调的图像">调整色调的<see cref="Bitmap"></see><paramref name="要调整色调的图像">图像</paramref></param>
    ''' <param name="红色百分比"><paramref name="红色百分比">颜色</paramref>的百分比(0-1)</param>
    ''' <param name="绿色百分比"><paramref name="绿色百分比">颜色</paramref>的百分比(0-1)</param>
    ''' <param name="蓝色百分比"><paramref name="蓝色百分比">颜色</paramref>的百分比(0-1)</param>
    ''' <returns>返回调整过颜色的<see cref="Bitmap"></see>图像</returns>
    <Extension()> Public Function 调整色调(要调整色调的图像 As Bitmap, 红色百分比 As Double, 绿色百分比 As Double, 蓝色百分比 As Double) As Bitmap
        Dim N As Bitmap = 要调整色调的图像.克隆副本
        应用调整色调(N, 红色百分比, 绿色百分比, 蓝色百分比)
        Return N
    End Function

#End Region
#Region "大小调整"
    ''' <summary>
    ''' 调整大小为指定新的大小
    ''' </summary>
    ''' <param name="要调整大小的图像">要调整大小的图像</param>
    ''' <param name="指定新的大小">新的图像大小: width为新的宽度，height为新的高度</param>
    <Extension()> Public Function 调整大小(要调整大小的图像 As Bitmap, 指定新的大小 As Size) As Bitmap
        ' Resizing is applied to a clone, so the returned bitmap has the new size while the source
        ' keeps its own.
        Dim N As Bitmap = 要调整大小的图像.克隆副本()
        CT图形图像.ResizeImage(N, 指定新的大小.Width, 指定新的大小.Height)
        Return N
    End Function
    ''' <summary>
    ''' 根据倍率更改图像大小
    ''' </summary>
    ''' <param name="要调整大小的图像">要调整大小的图像</param>
    ''' <param name="倍率">倍率</param>
    <Extension()> Public Function 调整大小(要调整大小的图像 As Bitmap, 倍率 As Double) As Bitmap
        Dim N As Bitmap = 要调整大小的图像.克隆副本()
        CT图形图像.ResizeImage(N, CInt(N.Width * 倍率), CInt(N.Height * 倍率))
        Return N
    End Function
#End Region


    <Extension()> Public Function 亮度(B As Bitmap) As Single
        Return ImageStatistics.Brightness(B)
    End Function
    <Extension()> Public Function 色调(B As Bitmap) As Single
        Return ImageStatistics.Level(B)
    End Function
    <Extension()> Public Function 饱和度(B As Bitmap) As Single
        Return ImageStatistics.Saturation(B)
    End Function

    Public Function 非透明区域的Region和GraphicsPath(图像 As Bitmap, Optional 透明检测容差 As Single = 0.2, Optional 边缘扩展 As Integer = 1) As 图形图像.形状和路径
        Return CT图形图像.CreateShapeFromBitmap(图像, 透明检测容差, 边缘扩展)
    End Function

#Region "创建/克隆市绘画板"
    ''' <summary>
    ''' 克隆图像的副本
    ''' </summary>
    ''' <param name="源图像">要克隆的图像</param>
    <Extension()> Public Function 克隆副本(源图像 As Bitmap) As Bitmap
        ' Clone() returns Object, so the cast is needed. The copy keeps the source's size and
        ' pixel format.
        Return CType(源图像.Clone(), Bitmap)
    End Function
    ''' <summary>
    ''' 克隆图像中指定区域的副本
    ''' </summary>
    ''' <param name="源图像">要克隆的图像</param>
    ''' <param name="克隆区域">要克隆的区域</param>
    <Extension()> Public Function 克隆副本(源图像 As Bitmap, 克隆区域 As Rectangle) As Bitmap
        ' The region must lie inside the source bounds, or GDI+ throws OutOfMemoryException
        ' instead of an argument error.
        Return 源图像.Clone(克隆区域, 源图像.PixelFormat)
    End Function
    ''' <summary>
    ''' 以指定的像素格式克隆图像中指定区域的副本
    ''' </summary>
    ''' <param name="源图像">要克隆的图像</param>
    ''' <param name="克隆区域">要克隆的区域</param>
    ''' <param name="像素格式">副本的像素格式</param>
    <Extension()> Public Function 克隆副本(源图像 As Bitmap, 克隆区域 As Rectangle, 像素格式 As PixelFormat) As Bitmap
        Return 源图像.Clone(克隆区域, 像素格式)
    End Function
    ''' <summary>
    ''' 以指定的像素格式克隆图像中指定区域的副本
    ''' </summary>
    ''' <param name="源图像">要克隆的图像</param>
    ''' <param name="克隆区域">要克隆的区域</param>
    ''' <param name="像素格式">副本的像素格式</param>
    <Extension()> Public Function 克隆副本(源图像 As Bitmap, 克隆区域 As RectangleF, 像素格式 As PixelFormat) As Bitmap
        ' The RectangleF overload has the same bounds rule. Fractional coordinates are handed to
        ' GDI+ unchanged.
        Return 源图像.Clone(克隆区域, 像素格式)
    End Function
    ''' <summary>
    ''' 图像的宽度
    ''' </summary>
    <Extension()> Public Function 宽度(图像 As Bitmap) As Integer
        Return 图像.Width
    End Function
    ''' <summary>
    ''' 图像的高度
    ''' </summary>
    <Extension()> Public Function 高度(图像 As Bitmap) As Integer
        Return 图像.Height
    End Function
    ''' <summary>
    ''' 创建适用于绘制的画布，并将画布的裁剪区域设为整个图像。
    ''' </summary>
    ''' <param name="图像">要提取画布的图像</param>
    <Extension()> Public Function 创建画布(图像 As Image) As Graphics
        ' Graphics.FromImage throws for indexed pixel formats. The caller must dispose the
        ' returned Graphics.
        Dim G As Graphics = Graphics.FromImage(图像)
        ' The clip covers the whole image, from (0,0) to Width×Height, so drawing is limited to
        ' the image area from the start.
        G.Clip = New Region(New Rectangle(0, 0, 图像.Width, 图像.Height))
        Return G
    End Function
#End Region

#Region "添加特效"
    ''' <summary>
    ''' 为指定的图像添加投影特效
    ''' </summary>
    ''' <param name="要应用投影特效的图像">要应用投影特效的图像</param>
    ''' <param name="影子大小">影子大小</param>
    ''' <param name="影子浓度">影子浓度</param>
    <Extension()> Public Function 投影(要应用投影特效的图像 As Image, 影子大小 As Integer, 影子浓度 As Integer) As Image
        ' The clone is assigned to a Bitmap, so the image passed in must be a Bitmap. A Metafile
        ' would throw InvalidCastException here.
        Dim N As Bitmap = CType(要应用投影特效的图像.Clone(), Image)
        N.投影(影子大小, 影子浓度)
        Return N
    End Function
    ''' <summary>
    ''' 为指定的图像添加外发光特效
    ''' </summary>
    ''' <param name="要应用外发光的图像">要应用外发光的图像</param>
    ''' <param name="光晕颜色">光生效的颜色</param>
    ''' <param name="光晕大小">光生效的大小</param>
    ''' <param name="光晕浓度">光生效的浓度</param>
    ''' <param name="挖空处理">使用挖空处理</param>
    <Extension()> Public Function 外发光(要应用外发光的图像 As Image, 光晕颜色 As Color, 光晕大小 As Integer, 光晕浓度 As Integer, Optional 挖空处理 As Boolean = False) As Image
        Dim N As Bitmap = CType(要应用外发光的图像, Bitmap).克隆副本(New Rectangle(0, 0, 要应用外发光的图像.Width, 要应用外发光的图像.Height), PixelFormat.Format32bppArgb)
        N.外发光(光晕颜色, 光晕大小, 光晕浓度, 挖空处理)
        Return N
    End Function
    ''' <summary>
    ''' 为指定的图像添加投影特效，并设定投影偏移量
    ''' </summary>
    ''' <param name="要应用投影特效的图像">要应用投影特效的图像</param>
    ''' <param name="影子大小">影子大小</param>
    ''' <param name="影子浓度">影子浓度</param>
    ''' <param name="偏移量">投影的偏移量</param>
    <Extension()> Public Function 投影(要应用投影特效的图像 As Image, 影子大小 As Integer, 影子浓度 As Integer, 偏移量 As Point) As Image
        ' Same Bitmap requirement as above. The offset moves the shadow relative to the image.
        Dim N As Bitmap = CType(要应用投影特效的图像.Clone(), Image)
        N.投影(影子大小, 影子浓度, 偏移量)
        Return N
    End Function
    ''' <summary>
    ''' 为指定的图像添加挖空投影特效
    ''' </summary>
    ''' <param name="要应用挖空投影特效的图像">要应用投影特效的图像</param>
    ''' <param name="影子大小">影子大小</param>
    ''' <param name="影子浓度">影子浓度</param>
    <Extension()> Public Function 挖空投影(要应用挖空投影特效的图像 As Image, 影子大小 As Integer, 影子浓度 As Integer) As Image
        Dim N As Bitmap = CType(要应用挖空投影特效的图像.Clone(), Image)
        N.挖空投影(影子大小, 影子浓度)
        Return N
    End Function
    ''' <summary>
    '''  为指定的图像添加投影特效，并设定投影偏移量
    ''' </summary>
    ''' <param name="要应用挖空投影特效的图像">要应用投影特效的图像</param>
    ''' <param name="影子大小">影子大小</param>
    ''' <param name="影子浓度">影子浓度</param>
    ''' <param name="偏移量">投影的偏移量</param>
    <Extension()> Public Function 挖空投影(要应用挖空投影特效的图像 As Image, 影子大小 As Integer, 影子浓度 As Integer, 偏移量 As Point) As Image
        Dim N As Bitmap = CType(要应用挖空投影特效的图像.Clone(), Image)
        N.挖空投影(影子大小, 影子浓度, 偏移量)
        Return N
    End Function
    ''' <summary>
    '''  模糊处理
    ''' </summary>
    ''' <param name="要应用模糊特效的图像">要应用模糊特效的图像</param>
    ''' <param name="模糊半径">模糊半径 </param>
    <Extension()> Public Function 模糊(要应用模糊特效的图像 As Image, 模糊半径 As Integer) As Image
        Dim N As Bitmap = CType(要应用模糊特效的图像.Clone(), Image)
        N.模糊(模糊半径)
        Return N
    End Function
    ''' <summary>
    ''' 添加透明度
    ''' </summary>
    ''' <param name="要应用透明度遮罩的图像">要应用透明度遮罩的图像</param>
    ''' <param name="透明遮罩">作为透明遮罩的图像</param>
    <Extension()> Public Function 应用透明度遮罩(要应用透明度遮罩的图像 As Image, 透明遮罩 As Image) As Image
        ' Both the image and the mask must be Bitmaps, or the casts throw InvalidCastException.
        Dim N As Bitmap = CType(要应用透明度遮罩的图像.Clone(), Image)
        N.应用透明度遮罩(CType(透明遮罩, Bitmap))
        Return N
    End Function
    ''' <summary>
    '''  应用灰度特效
    ''' </summary>
    <Extension()> Public Function 灰度(要应用灰度特效的图像 As Image) As Image
        ' Works on a clone, so the image passed in keeps its colours.
        Dim N As Bitmap = CType(要应用灰度特效的图像.Clone(), Image)
        N = N.灰度()
        Return N
    End Function
    ''' <summary>
    ''' 将图像应用染色效果，支持叠加、填充、覆盖3种染色模式
    ''' </summary>
    ''' <param name="要染色的图像">要染色的图像</param>
    ''' <param name="要染的颜色">要染的颜色</param>
    ''' <param name="模式">模式叠加、覆盖、填充</param>
    ''' <param name="浓度">浓度</param>
    <Extension(), Description("将图像应用染色效果，支持叠加、填充、覆盖3种染色模式")>
    Public Function 染色(要染色的图像 As Image, 要染的颜色 As Color, 模式 As 图形图像.染色模式, 浓度!) As Image
        ' 浓度 is a Single, as the ! type character shows. It is passed through unchanged together
        ' with the mode.
        Dim N As Bitmap = CType(要染色的图像.Clone(), Image)
        N = N.染色(要染的颜色, 模式, 浓度)
        Return N
    End Function
    ''' <summary>
    ''' 更改图像黑白
    ''' </summary>
    ''' <param name="要应用黑白特效的图像">要应用黑白特效的图像</param>
    <Extension()> Public Function 黑白(要应用黑白特效的图像 As Image, 分量值 As Integer) As Image
        Dim N As Bitmap = CType(要应用黑白特效的图像.Clone(), Image)
        N.黑白(分量值)
        Return N
    End Function
    ''' <summary>
    ''' 改变图像的对比度
    ''' </summary>
    ''' <param name="要应用更改对比度的图像">要应用到的图像</param>
    ''' <param name="分量值">灰度分量值</param>
    ''' <param name="亮度百分比">亮度</param>
    <Extension()> Public Function 更改对比度(要应用更改对比度的图像 As Image, 分量值 As Integer, Optional 亮度百分比 As Single = Nothing) As Image
        Dim N As Bitmap = CType(要应用更改对比度的图像.Clone(), Image)
        ' 亮度百分比 defaults to Nothing, which for a Single is 0.0. Leaving it out therefore passes 0,
        ' not "no change requested".
        N.更改对比度(分量值, 亮度百分比)
        Return N
    End Function
    ''' <param name="方式">“亮度作为透明度”将图像中的亮部设置为不透明，暗部设置为透明。“暗度作为透明度”将图像中的暗部设置为不透明，而亮部设置为透明。</param>
    <Extension(), Description("将一张图像中的明暗亮度应用为透明度，亮度越暗透明度越大")>
    Public Function 亮度应用为透明度(要应用特效的图像 As Image, Optional 方式 As 图形图像.处理方式 = 图形图像.处理方式.暗度作为透明度) As Image
        ' The default mode is 暗度作为透明度, so dark areas become opaque and bright areas transparent
        ' unless the other mode is chosen.
        Dim ImageB As Bitmap = CType(要应用特效的图像.Clone(), Image)
        ImageB.亮度应用为透明度(方式)
        Return ImageB
    End Function
    ''' <summary>
    ''' 调整亮度
    ''' </summary>
    ''' <param name="要调整亮度的图像">要调整亮度的图像</param>
    <Extension()> Public Function 更改亮度(要调整亮度的图像 As Image, 亮度值_负128到128 As Integer) As Image
        Dim N As Bitmap = CType(要调整亮度的图像.Clone(), Image)
        CT图形图像.AdjustBrightness(N, 亮度值_负128到128)
        Return N
    End Function
    ''' <summary>
    ''' 反色处理
    ''' </summary>
    <Extension()> Public Function 反色(要应用反色特效的图像 As Image) As Image
        Dim N As Bitmap = CType(要应用反色特效的图像.Clone(), Image)
        应用反色(N)
        Return N
    End Function
    ''' <summary>
    ''' 将图像中的一个颜色替换成另一个颜色 色彩容差百分比: 表示色彩数值的容许误差 处理透明通道: 是否包含透明通道
    ''' </summary>
    ''' <param name="要应用替换颜色的图像">要应用替换颜色的图像</param>
    ''' <param name="选定的颜色">选定的颜色</param>
    ''' <param name="替换成颜色">替换成颜色</param>
    ''' <param name="处理透明通道">是否包含透明通道</param>
    <Extension()> Public Function 替换颜色(要应用替换颜色的图像 As Image, 选定的颜色 As Color, 替换成颜色 As Color, Optional 色彩容差百分比 As Double = 0, Optional 处理透明通道 As Boolean = False) As Image
        ' Unlike the Bitmap overload, this one casts first, so the Image must be a Bitmap. The
        ' copy is again forced to Format32bppArgb, covering the full Width×Height.
        Dim 图像 As Bitmap = CType(要应用替换颜色的图像, Bitmap).克隆副本(New Rectangle(0, 0, 要应用替换颜色的图像.Width, 要应用替换颜色的图像.Height), PixelFormat.Format32bppArgb)
        应用替换颜色(图像, 选定的颜色, 替换成颜色, 色彩容差百分比, 处理透明通道)
        ' A new 32bppArgb bitmap is returned, separate from the input, and the caller owns it.
        Return 图像
    End Function

#End Region

End Module

End Namespace

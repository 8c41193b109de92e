Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports ZENRILIN.图形图像

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "【023图像】"
    ''' <summary>
    ''' 将图像作为九宫格拼图重新拼图，返回拼图后的结果
    ''' </summary>
    ''' <param name="原图"></param>
    ''' <param name="目标图尺寸">指定新图像的宽高</param>
    ''' <param name="_边距">如果不希望缩放边缘图像，可以设置此属性</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 九宫格拼图(原图 As Image, 目标图尺寸 As Size, _边距 As 切割边距) As Bitmap
        ' DirectCast does no conversion. An Image that is not a Bitmap, such as a Metafile, throws
        ' InvalidCastException here instead of being redrawn. Every Image overload below that
        ' casts behaves the same way.
        Return DirectCast(原图, Bitmap).九宫格拼图(目标图尺寸, _边距)
    End Function
    ''' <summary>
    ''' 将图片裁剪为圆形
    ''' </summary>
    ''' <param name="源图"></param>
    ''' <param name="向内缩进">设置此数值为0或负数时，为贴近图片边缘，设置为正整数时则向内缩小边距</param>
    ''' <returns></returns>
    <Extension> Public Function 剪成圆形(源图 As Bitmap, Optional 向内缩进 As Integer = 0) As Bitmap
        ' The in-place circle cut runs on the value 克隆 returns. 源图 itself is never passed to
        ' 剪切成_圆形.
        Dim 结果 As Bitmap = 源图.克隆副本()
        结果.剪切成_圆形(向内缩进)
        Return 结果
    End Function
    ''' <summary>
    ''' 将图像转ICO图标
    ''' </summary>
    ''' <param name="要生成的图像">要生成的图像</param>
    ''' <param name="图标大小">生成的图像大小，默认64*64，可设置为16-256之间的整数</param>
    ''' <returns></returns>
    <Extension> Public Function 生成ICO图标(要生成的图像 As Bitmap, Optional 图标大小 As Integer = 64) As Icon
        Return 要生成的图像.绘制ICO图标(图标大小)
    End Function
    ''' <summary>
    ''' 将图片按指定宽度或高度或较大的一方进行缩放，如果想要加载图片时进行缩放效果更好
    ''' </summary>
    ''' <param name="源图">要操作的图像</param>
    ''' <param name="限定范围">要限定的最大宽度或高度</param>
    <Extension> Public Function 缩放到指定宽度或高度(源图 As Bitmap, 限定范围 As Integer) As Bitmap
        Return 源图.缩放图像(限定范围)
    End Function
    ''' <summary>
    ''' 将源图进行缩放，缩放后仍然居中，如果想要加载图片时进行缩放效果更好
    ''' </summary>
    ''' <param name="源图">要操作的图像</param>
    ''' <param name="限定宽度">限定此图片宽度</param>
    ''' <returns></returns>
    <Extension> Public Function 缩放到指定宽度并居中(源图 As Bitmap, 限定宽度 As Integer) As Bitmap
        Return CT图形图像.ResizeToSquare(源图, 限定宽度)
    End Function
    ''' <summary>
    ''' 计算两张图片相似度
    ''' </summary>
    ''' <param name="源图">如果源图与对比图尺寸相同，或拥有相同的宽或高则可以对比，否则返回0</param>
    ''' <param name="对比图">要与源图获取相似度的对比图</param>
    ''' <param name="容差0_200">指定两张相同的图片获取相似度也不能获取到100%，可以设置容差提高命中度</param>
    ''' <returns>返回0-100的整数</returns>
    <Extension> Public Function 对比相似度(源图 As Bitmap, 对比图 As Bitmap, 容差0_200 As Integer) As Single
        Return 图形图像.对比相似度(源图, 对比图, 容差0_200)
    End Function
    ''' <summary>
    ''' 计算两张图片相似度
    ''' </summary>
    ''' <param name="源图">如果源图与对比图尺寸相同，或拥有相同的宽或高则可以对比，否则返回0</param>
    ''' <param name="对比图">要与源图获取相似度的对比图</param>
    ''' <returns>返回0-100的整数</returns>
    <Extension> Public Function 对比相似度(源图 As Bitmap, 对比图 As Bitmap) As Single
        Return 图形图像.对比相似度(源图, 对比图, 0)
    End Function
    ''' <summary>
    ''' 将两张图按位置进行对比，相同的颜色应用填充颜色
    ''' </summary>
    ''' <param name="源图"></param>
    ''' <param name="对比图"></param>
    ''' <param name="容差0_200">进行对比时的容差，如果设置为0完全相同才会被应用为填充色，如果设置为200则会有一半的匹配可能。默认10</param>
    ''' <param name="填充颜色">进行对比后相同颜色将会填充为此颜色</param>
    ''' <returns></returns>
    <Description("使用对比图与源图进行对比，相同部分变成指定颜色")> <Extension> Public _
     Function 交集处理(源图 As Bitmap, 对比图 As Bitmap, 容差0_200 As Integer, 填充颜色 As Color) As Bitmap
        ' The Bitmap overloads pass source, comparison image and tolerance straight through, so
        ' any range or size rule lives in 处理对比图交集.
        Return 源图.处理对比图交集(对比图, 容差0_200, 填充颜色)
    End Function

    ''' <summary>
    ''' 将两张图按位置进行对比，不相同的颜色应用填充颜色
    ''' </summary>
    ''' <param name="源图"></param>
    ''' <param name="对比图"></param>
    ''' <param name="容差0_200">进行对比时的容差，如果设置为0完全相同才会被应用为填充色，如果设置为200则会有一半的匹配可能。默认10</param>
    ''' <param name="填充颜色">进行对比后不相同的颜色将会填充为此颜色</param>
    ''' <returns></returns>
    <Description("使用对比图与源图进行对比，不同部分变成指定颜色")> <Extension> Public _
     Function 差集处理(源图 As Bitmap, 对比图 As Bitmap, 容差0_200 As Integer, 填充颜色 As Color) As Bitmap
        Return 源图.处理对比图差集(对比图, 容差0_200, 填充颜色)
    End Function
    ''' <summary>
    ''' 将源图中指定区域填充为一个颜色
    ''' </summary>
    ''' <param name="源图">要处理的图像</param>
    ''' <param name="区域">要填充的区域</param>
    ''' <param name="填充的颜色">填充的颜色</param>
    ''' <returns></returns>
    <Extension> Public Function 指定区域填充颜色(源图 As Bitmap, 区域 As Rectangle, 填充的颜色 As Color) As Bitmap
        Return 源图.填充区域(区域, 填充的颜色)
    End Function
    ''' <summary>
    ''' 将图片裁剪为圆形
    ''' </summary>
    ''' <param name="源图"></param>
    ''' <param name="向内缩进">设置此数值为0或负数时，为贴近图片边缘，设置为正整数时则向内缩小边距</param>
    ''' <returns></returns>
    <Extension> Public Function 剪成圆形(源图 As Image, Optional 向内缩进 As Integer = 0) As Image
        ' The result of 克隆为位图 is cast to Bitmap before the in-place cut. The declared return type
        ' is Image, but the object handed back is a Bitmap whenever the cast succeeds.
        Dim 结果 As Bitmap = DirectCast(源图.克隆为位图(), Bitmap)
        结果.剪切成_圆形(向内缩进)
        Return 结果
    End Function
    ''' <summary>
    ''' 将图像作为ico图标
    ''' </summary>
    ''' <param name="要生成的图像">要生成的图像</param>
    ''' <param name="图标大小">生成的图像大小，默认64*64，可设置为16-256之间的整数</param>
    ''' <returns></returns>
    <Extension> Public Function 生成ICO图标(要生成的图像 As Image, Optional 图标大小 As Integer = 64) As Icon
        ' Only a Bitmap can be turned into an icon through this overload. The 16-256 size range is
        ' passed to 绘制ICO图标 without a check here.
        Return DirectCast(要生成的图像, Bitmap).绘制ICO图标(图标大小)
    End Function
    ''' <summary>
    ''' 将图片按指定宽度或高度或较大的一方进行缩放，如果想要加载图片时进行缩放效果更好
    ''' </summary>
    ''' <param name="源图">要操作的图像</param>
    ''' <param name="限定范围">要限定的最大宽度或高度</param>
    <Extension> Public Function 缩放到指定宽度或高度(源图 As Image, 限定范围 As Integer) As Image
        ' This overload passes the source object itself to 缩放图像; no copy is made at this layer.
        ' Whatever 缩放图像 does to its input therefore happens to the caller's image.
        Return DirectCast(源图, Bitmap).缩放图像(限定范围)
    End Function
    ''' <summary>
    ''' 将源图进行缩放，缩放后仍然居中，如果想要加载图片时进行缩放效果更好
    ''' </summary>
    ''' <param name="源图">要操作的图像</param>
    ''' <param name="限定宽度">限定此图片宽度</param>
    ''' <returns></returns>
    <Extension> Public Function 缩放到指定宽度并居中(源图 As Image, 限定宽度 As Integer) As Image
        ' The source object itself is handed to 缩放图像并居中; this layer makes no copy.
        Return CT图形图像.ResizeToSquare(源图, 限定宽度)
    End Function
    ''' <summary>
    ''' 计算两张图片相似度
    ''' </summary>
    ''' <param name="源图">如果源图与对比图尺寸相同，或拥有相同的宽或高则可以对比，否则返回0</param>
    ''' <param name="对比图">要与源图获取相似度的对比图</param>
    ''' <param name="容差0_200">指定两张相同的图片获取相似度也不能获取到100%，可以设置容差提高命中度</param>
    ''' <returns>返回0-100的整数</returns>
    <Extension> Public Function 对比相似度(源图 As Image, 对比图 As Image, 容差0_200 As Integer) As Single
        ' Both arguments are cast before any comparison starts. A non-Bitmap in either position
        ' throws instead of reaching the size check that returns 0.
        Return 图形图像.对比相似度(DirectCast(源图, Bitmap), DirectCast(对比图, Bitmap), 容差0_200)
    End Function
    ''' <summary>
    ''' 计算两张图片相似度
    ''' </summary>
    ''' <param name="源图">如果源图与对比图尺寸相同，或拥有相同的宽或高则可以对比，否则返回0</param>
    ''' <param name="对比图">要与源图获取相似度的对比图</param>
    ''' <returns>返回0-100的整数</returns>
    <Extension> Public Function 对比相似度(源图 As Image, 对比图 As Image) As Single
        ' As with the tolerance overload, both images are cast first, and a non-Bitmap in either
        ' position throws.
        Return 图形图像.对比相似度(DirectCast(源图, Bitmap), DirectCast(对比图, Bitmap), 0)
    End Function
    ''' <summary>
    ''' 将两张图按位置进行对比，相同的颜色应用填充颜色
    ''' </summary>
    ''' <param name="源图"></param>
    ''' <param name="对比图"></param>
    ''' <param name="容差0_200">进行对比时的容差，如果设置为0完全相同才会被应用为填充色，如果设置为200则会有一半的匹配可能。默认10</param>
    ''' <param name="填充颜色">进行对比后相同颜色将会填充为此颜色</param>
    ''' <returns></returns>
    <Description("使用对比图与源图进行对比，相同部分变成指定颜色")> <Extension> Public _
     Function 交集处理(源图 As Image, 对比图 As Image, 容差0_200 As Integer, 填充颜色 As Color) As Image
        ' The caller's two images go straight to 处理对比图交集 with no copy at this layer. The tolerance
        ' is passed through unchecked, so its 0-200 range rests on the callee.
        Return DirectCast(源图, Bitmap).处理对比图交集(DirectCast(对比图, Bitmap), 容差0_200, 填充颜色)
    End Function
    ''' <summary>
    ''' 将两张图按位置进行对比，不相同的颜色应用填充颜色
    ''' </summary>
    ''' <param name="源图"></param>
    ''' <param name="对比图"></param>
    ''' <param name="容差0_200">进行对比时的容差，如果设置为0完全相同才会被应用为填充色，如果设置为200则会有一半的匹配可能。默认10</param>
    ''' <param name="填充颜色">进行对比后不相同的颜色将会填充为此颜色</param>
    ''' <returns></returns>
    <Description("使用对比图与源图进行对比，不同部分变成指定颜色")> <Extension> Public _
     Function 差集处理(源图 As Image, 对比图 As Image, 容差0_200 As Integer, 填充颜色 As Color) As Image
        ' Same as the intersection overload: no copy at this layer, and the tolerance goes through
        ' unchecked.
        Return DirectCast(源图, Bitmap).处理对比图差集(DirectCast(对比图, Bitmap), 容差0_200, 填充颜色)
    End Function
    ''' <summary>
    ''' 将源图中指定区域填充为一个颜色
    ''' </summary>
    ''' <param name="源图">要处理的图像</param>
    ''' <param name="区域">要填充的区域</param>
    ''' <param name="填充的颜色">填充的颜色</param>
    ''' <returns></returns>
    <Extension> Public Function 指定区域填充颜色(源图 As Image, 区域 As Rectangle, 填充的颜色 As Color) As Image
        ' 填充区域 receives the caller's bitmap, not a copy made here. The rectangle is passed through
        ' unclipped.
        Return DirectCast(源图, Bitmap).填充区域(区域, 填充的颜色)
    End Function

#End Region
#Region "025文字"
    ''' <summary>
    ''' 获取绘制文字所需的大小
    ''' </summary>
    ''' <param name="G">画布</param>
    ''' <param name="要绘制的文本">要绘制的文字</param>
    ''' <param name="字体">要绘制的字体</param>
    ''' <param name="限制最大宽度">行最大宽度，自动分行</param>
    ''' <param name="行距">行距，可用于部分不规则的文本布局方式</param>
    ''' <returns></returns>
    <Extension> Public Function 获取绘制文字所需大小(G As Graphics, 要绘制的文本 As String, 字体 As Font, Optional 限制最大宽度 As Integer = Integer.MaxValue, Optional 行距 As Integer = 2) As Size
        Return CT图形图像.MeasureTextWithGraphics(G, 要绘制的文本, 字体, 限制最大宽度)
    End Function
    ''' <summary>
    ''' 获取绘制文字所需的大小
    ''' </summary>
    ''' <param name="要绘制的文本">要绘制的文字</param>
    ''' <param name="字体">要绘制的字体</param>
    ''' <param name="限制最大宽度">行最大宽度，自动分行</param>
    ''' <param name="行距">行距，可用于部分不规则的文本布局方式</param>
    ''' <returns></returns>
    <Extension> Public Function 获取绘制文字所需大小(要绘制的文本 As String, 字体 As Font, Optional 限制最大宽度 As Integer = Integer.MaxValue, Optional 行距 As Integer = 2) As Size
        Return CT图形图像.MeasureTextSize(要绘制的文本, 字体, 限制最大宽度)
    End Function
    ''' <summary>
    ''' 获取绘制彩色文字所需的大小，可用于智能判断日期时间的的大小
    ''' </summary>
    ''' <param name="G">GDI32画布</param>
    ''' <param name="要绘制的文本">要绘制的文字，以@符号开始的文本会自动判断为颜色标记，颜色标记以@和数字表示，如@1123456测试@2文字</param>
    ''' <param name="字体">要绘制的字体</param>
    ''' <param name="限制最大宽度">行最大宽度，自动分行</param>
    ''' <param name="行距">行距，可用于部分不规则的文本布局方式</param>
    ''' <returns></returns>
    <Extension> Public Function 获取绘制彩色文字所需大小(G As Graphics, 要绘制的文本 As String, 字体 As Font, Optional 限制最大宽度 As Integer = Integer.MaxValue, Optional 行距 As Integer = 2) As Size
        Return CT图形图像.MeasureColoredText(要绘制的文本, 字体, 限制最大宽度, 行距)
    End Function
    ''' <summary>
    ''' 计算图像的平均色
    ''' </summary>
    ''' <param name="要计算平均色的图像"></param>
    ''' <returns></returns>
    <Extension> Public Function 平均色(要计算平均色的图像 As Bitmap) As Color
        Return 要计算平均色的图像.获取平均色()
    End Function
    ''' <summary>
    ''' 计算图像的平均色
    ''' </summary>
    ''' <param name="要计算平均色的图像"></param>
    ''' <returns></returns>
    <Extension> Public Function 平均色(要计算平均色的图像 As Image) As Color
        ' The cast applies here as well: only a Bitmap reaches 获取平均色, and any other Image throws
        ' first.
        Return DirectCast(要计算平均色的图像, Bitmap).获取平均色()
    End Function
    ''' <summary>
    ''' 将描边文字绘制至画布上
    ''' </summary>
    ''' <param name="G">画布</param>
    ''' <param name="要绘制的文字">要绘制的文字的字符串内容，注意不要直接传入富文本，如果需要要对字体大小进行操作可以绘制完文字后再进行缩放操作，如果使用的字体不是你的预期，请检查特性是否播放了字体文件</param>
    ''' <param name="字体">使用的字体对象</param>
    ''' <param name="要绘制的区域">要绘制到的区域</param>
    ''' <param name="文字颜色">文字最终颜色</param>
    ''' <param name="描边颜色">文字描边的颜色</param>
    ''' <param name="对齐方式">文字的对齐方式</param>
    <Extension> Public Sub 绘制描边文字(G As Graphics, 要绘制的文字 As String, 字体 As Font, 要绘制的区域 As Rectangle, 文字颜色 As Color, 描边颜色 As Color, 对齐方式 As StringFormat)
        CT图形图像.DrawShadowedText(G, 要绘制的文字, 字体, 要绘制的区域, 文字颜色, 描边颜色, 对齐方式)
    End Sub
    ''' <summary>
    ''' 将描边文字绘制至画布上
    ''' </summary>
    ''' <param name="G">画布</param>
    ''' <param name="要绘制的文字">要绘制的文字的字符串内容，注意不要直接传入富文本，如果需要要对字体大小进行操作可以绘制完文字后再进行缩放操作，如果使用的字体不是你的预期，请检查特性是否播放了字体文件</param>
    ''' <param name="字体">使用的字体对象</param>
    ''' <param name="要绘制的区域">要绘制到的区域</param>
    ''' <param name="文字渐变颜色1">文字最终颜色__使用渐变色绘制</param>
    ''' <param name="文字渐变颜色2">文字渐变颜色__使用渐变色绘制</param>
    ''' <param name="描边颜色">文字描边的颜色</param>
    ''' <param name="对齐方式">文字的对齐方式</param>
    <Extension> Public Sub 绘制描边文字(G As Graphics, 要绘制的文字 As String, 字体 As Font, 要绘制的区域 As Rectangle, 文字渐变颜色1 As Color, 文字渐变颜色2 As Color, 描边颜色 As Color, 对齐方式 As StringFormat)
        G.DrawStringOutline(要绘制的文字, 字体, 要绘制的区域, 文字渐变颜色1, 文字渐变颜色2, 描边颜色, 对齐方式)
    End Sub
    ''' <summary>
    ''' 将描边文字绘制至画布上
    ''' </summary>
    ''' <param name="G">画布</param>
    ''' <param name="要绘制的文字">要绘制的文字的字符串内容，请勿传入带有尺寸的字符串，如果需要要对字体大小进行操作及修改粗体等，可以使用其它源码，本源码仅使用均匀测量描边图像后经过赋值、合成而成</param>
    ''' <param name="字体">使用的字体对象</param>
    ''' <param name="要绘制的区域">要绘制到的区域</param>
    ''' <param name="文字颜色">文字最终颜色</param>
    ''' <param name="描边颜色">文字描边的颜色</param>
    <Extension> Public Sub 绘制描边文字(G As Graphics, 要绘制的文字 As String, 字体 As Font, 要绘制的区域 As Rectangle, 文字颜色 As Color, 描边颜色 As Color)
        CT图形图像.DrawOutlinedText(G, 要绘制的文字, 字体, 要绘制的区域, 文字颜色, 描边颜色)
    End Sub
    ''' <summary>
    ''' 将描边文字绘制至画布上
    ''' </summary>
    ''' <param name="G">画布</param>
    ''' <param name="要绘制的文字">要绘制的文字的字符串内容，请勿传入带有尺寸的字符串，如果需要要对字体大小进行操作及修改粗体等，可以使用其它源码，本源码仅使用均匀测量描边图像后经过赋值、合成而成</param>
    ''' <param name="字体">使用的字体对象</param>
    ''' <param name="要绘制的区域">要绘制到的区域</param>
    ''' <param name="文字渐变颜色1">文字最终颜色__使用渐变色绘制</param>
    ''' <param name="文字渐变颜色2">文字渐变颜色__使用渐变色绘制</param>
    ''' <param name="描边颜色">文字描边的颜色</param>
    <Extension> Public Sub 绘制描边文字(G As Graphics, 要绘制的文字 As String, 字体 As Font, 要绘制的区域 As Rectangle, 文字渐变颜色1 As Color, 文字渐变颜色2 As Color, 描边颜色 As Color)
        G.DrawStringOutline(要绘制的文字, 字体, 要绘制的区域, 文字渐变颜色1, 文字渐变颜色2, 描边颜色)
    End Sub

#End Region
#Region "026图像"
#Region "特效"
    ''' <summary>
    ''' 给图像添加透明度，透明度为0-1的小数，值越大图像越透明
    ''' </summary>
    ''' <param name="要应用透明特效的图像"></param>
    ''' <param name="透明度">设置图像的透明度，值为0-1的小数</param>
    ''' <returns></returns>
    <Extension> Public Function 透明(要应用透明特效的图像 As Bitmap, 透明度 As Single) As Bitmap
        ' Clone gives an independent copy in the same pixel format, so 应用透明度 works on the copy and
        ' the argument is not touched. The effect methods below follow the same clone-then-modify
        ' order, except 模糊.
        Dim 结果 As Bitmap = DirectCast(要应用透明特效的图像.Clone(), Bitmap)
        结果.应用透明度(透明度)
        Return 结果
    End Function
    ''' <summary>
    ''' 给图像添加透明度，透明度为0-1的小数，值越大图像越透明
    ''' </summary>
    ''' <param name="要应用透明特效的图像"></param>
    ''' <param name="透明度">设置图像的透明度，值为0-1的小数</param>
    ''' <returns></returns>
    <Extension> Public Function 透明(要应用透明特效的图像 As Image, 透明度 As Single) As Bitmap
        ' Image.Clone returns a copy of the same runtime type, so the cast only succeeds for
        ' Bitmap sources. The transparency goes onto that copy, and the caller's image is left as
        ' it was.
        Dim 结果 As Bitmap = DirectCast(要应用透明特效的图像.Clone(), Bitmap)
        结果.应用透明度(透明度)
        Return 结果
    End Function
    ''' <summary>
    ''' 从网址获取图像，这个过程有些耗时。
    ''' </summary>
    ''' <param name="网址"></param>
    ''' <returns></returns>
    <Extension> Public Function 从网址获取图像(网址 As String) As Bitmap
        Return 网址._从网址获取图像()
    End Function
    ''' <summary>
    ''' 创建一个画布，并设置剪切区域防止绘制溢出的图片，
    ''' 使用完毕后必须调用画布对象的Dispose方法，如果画布没有释放则无法使用其它GDI32对象操作此图像
    ''' </summary>
    ''' <param name="图像"></param>
    ''' <returns></returns>
    <Extension> Public Function 创建画布(图像 As Bitmap) As Graphics
        ' Graphics.FromImage throws for bitmaps with an indexed pixel format, so 1bpp, 4bpp or
        ' 8bpp images must be converted before a canvas can be made.
        Dim G As Graphics = Graphics.FromImage(图像)
        ' The clip is exactly the bitmap's own rectangle from the origin. A 100×50 image clips to
        ' (0,0)-(100,50), and anything drawn past those edges is discarded.
        G.Clip = New Region(New Rectangle(0, 0, 图像.宽度, 图像.高度))
        Return G
    End Function
    ''' <summary>
    ''' 给图像添加投影特效
    ''' </summary>
    ''' <param name="要应用投影特效的图像"></param>
    ''' <returns></returns>
    <Extension> Public Function 投影(要应用投影特效的图像 As Bitmap, 影子大小 As Integer, 影子浓度 As Integer) As Bitmap
        ' The shadow is added to a Clone, so the argument keeps its pixels. The overload with 偏移量
        ' differs only in passing the offset on.
        Dim 结果 As Bitmap = DirectCast(要应用投影特效的图像.Clone(), Bitmap)
        图形图像.投影(结果, 影子大小, 影子浓度, Point.Empty)
        Return 结果
    End Function
    ''' <summary>
    ''' 给图像添加外发光效果
    ''' </summary>
    ''' <param name="要应用外发光的图像"></param>
    ''' <param name="光晕颜色">光晕颜色</param>
    ''' <param name="光晕大小">光晕的大小，反模糊的半径</param>
    ''' <param name="光晕浓度">光晕的浓度</param>
    ''' <param name="挖空处理">是否在制作外发光效果时将原图像部分挖空再叠加图像</param>
    ''' <returns></returns>
    <Extension> Public Function 外发光(要应用外发光的图像 As Bitmap, 光晕颜色 As Color, 光晕大小 As Integer, 光晕浓度 As Integer, Optional 挖空处理 As Boolean = False) As Bitmap
        ' Cloning into Format32bppArgb gives the result an alpha channel, whatever pixel format
        ' the source had.
        Dim 结果 As Bitmap = 要应用外发光的图像.Clone(New Rectangle(0, 0, 要应用外发光的图像.宽度 - 1, 要应用外发光的图像.高度 - 1), PixelFormat.Format32bppArgb)
        结果.添加外发光(光晕颜色, 光晕大小, 光晕浓度, 挖空处理)
        Return 结果
    End Function
    ''' <summary>
    ''' 给图像添加投影特效，可指定偏移值，留给深度自定义使用
    ''' </summary>
    ''' <param name="要应用投影特效的图像"></param>
    ''' <param name="偏移量">用作设置偏移原始图像的值，可用作模拟立体图形的操作</param>
    ''' <returns></returns>
    <Extension> Public Function 投影(要应用投影特效的图像 As Bitmap, 影子大小 As Integer, 影子浓度 As Integer, 偏移量 As Point) As Bitmap
        Dim 结果 As Bitmap = DirectCast(要应用投影特效的图像.Clone(), Bitmap)
        图形图像.投影(结果, 影子大小, 影子浓度, 偏移量)
        Return 结果
    End Function
    ''' <summary>
    ''' 给图像应用挖空投影
    ''' </summary>
    ''' <param name="要应用挖空投影特效的图像"></param>
    ''' <returns></returns>
    <Extension> Public Function 挖空投影(要应用挖空投影特效的图像 As Bitmap, 影子大小 As Integer, 影子浓度 As Integer) As Bitmap
        ' The hollow shadow is also built on a Clone. The offset overload below keeps the same
        ' order.
        Dim 结果 As Bitmap = DirectCast(要应用挖空投影特效的图像.Clone(), Bitmap)
        图形图像.挖空投影(结果, 影子大小, 影子浓度)
        Return 结果
    End Function
    ''' <summary>
    ''' 给图像加入挖空投影特效，可指定偏移，留给创意开发
    ''' </summary>
    ''' <param name="要应用挖空投影特效的图像"></param>
    ''' <returns></returns>
    <Extension> Public Function 挖空投影(要应用挖空投影特效的图像 As Bitmap, 影子大小 As Integer, 影子浓度 As Integer, 偏移量 As Point) As Bitmap
        Dim 结果 As Bitmap = DirectCast(要应用挖空投影特效的图像.Clone(), Bitmap)
        图形图像.挖空投影(结果, 影子大小, 影子浓度, 偏移量)
        Return 结果
    End Function
    ''' <summary>
    ''' 给图像加入模糊效果
    ''' </summary>
    ''' <param name="要应用模糊特效的图像"></param>
    ''' <param name="模糊半径">模糊的半径，与浓度成正比，浓度越大效果越重，最小值1，值越大效果越慢不提倡多次模糊</param>
    ''' <returns></returns>
    <Extension> Public Function 模糊(要应用模糊特效的图像 As Bitmap, 模糊半径 As Integer) As Bitmap
        ' Unlike the other effects here, no copy is taken. 结果 is the caller's bitmap itself, so
        ' 应用模糊 changes the input and the same instance comes back.
        Dim 结果 As Bitmap = 要应用模糊特效的图像
        CT图形图像.CompressBitmap(结果, 模糊半径)
        Return 结果
    End Function
    ''' <summary>
    ''' 应用透明遮罩覆盖原图
    ''' </summary>
    ''' <param name="要应用透明度遮罩的图像"></param>
    ''' <param name="透明遮罩">将遮罩图像的透明度叠加到原图像，模式为只修改alpha通道</param>
    ''' <returns></returns>
    <Extension> Public Function 应用透明度遮罩(要应用透明度遮罩的图像 As Bitmap, 透明遮罩 As Bitmap) As Bitmap
        ' The mask is applied to a Clone of the target. 透明遮罩 is passed as is, with no size
        ' matching done here.
        Dim 结果 As Bitmap = DirectCast(要应用透明度遮罩的图像.Clone(), Bitmap)
        结果.叠加透明遮罩(透明遮罩)
        Return 结果
    End Function
    ''' <summary>
    ''' 将彩色图像转换为灰度图像
    ''' </summary>
    ''' <param name="要应用灰度特效的图像"></param>
    ''' <returns></returns>
    <Extension> Public Function 灰度(要应用灰度特效的图像 As Bitmap) As Bitmap
        Dim 结果 As Bitmap = DirectCast(要应用灰度特效的图像.Clone(), Bitmap)
        CT图形图像.ToGrayscale(结果)
        Return 结果
    End Function
    ''' <summary>
    ''' 将图像叠加颜色，染色为指定的颜色
    ''' </summary>
    ''' <param name="要染色的图像"></param>
    ''' <param name="要染的颜色">将原图像根据图像的灰度情况，叠加需要染色的颜色，应用浓度叠加到图像上，浓度为0总是原图，浓度越大越接近染色颜色</param>
    ''' <param name="模式">染色模式</param>
    ''' <param name="浓度"></param>
    ''' <returns></returns>
    <Extension> <Description("将图像应用染色效果，支持叠加、填充、覆盖3种染色模式")> Public Function 染色(要染色的图像 As Bitmap, 要染的颜色 As Color, 模式 As 染色模式, 浓度 As Single) As Bitmap
        ' Tinting happens on a Clone. 浓度 is passed through unclamped, so the rule that 0 means the
        ' original image depends on 应用染色.
        Dim 结果 As Bitmap = DirectCast(要染色的图像.Clone(), Bitmap)
        CT图形图像.Tint(结果, 要染的颜色, CType(模式, CT图形图像.染色模式), 浓度)
        Return 结果
    End Function
    ''' <summary>
    ''' 产生单色图像
    ''' </summary>
    ''' <param name="要应用黑白特效的图像"></param>
    ''' <param name="分量值"></param>
    ''' <returns></returns>
    <Extension> Public Function 黑白(要应用黑白特效的图像 As Bitmap, 分量值 As Integer) As Bitmap
        Dim 结果 As Bitmap = DirectCast(要应用黑白特效的图像.Clone(), Bitmap)
        结果.单色灰度(分量值)
        Return 结果
    End Function
    ''' <summary>
    ''' 更改图像亮度和对比度
    ''' </summary>
    ''' <param name="要应用更改对比度的图像">要应用更改对比度的图像</param>
    ''' <param name="分量值">设置对比度数值，取值0（最低）-512（最高）</param>
    ''' <param name="亮度百分比">Color的RGB属性同比例增强或减弱，可选值默认为0</param>
    ''' <returns></returns>
    <Extension> Public Function 更改对比度(要应用更改对比度的图像 As Bitmap, 分量值 As Integer, Optional 亮度百分比 As Single = 0F) As Bitmap
        ' The contrast value and brightness percentage go through unchecked. The 0-512 range in
        ' the parameter doc is not enforced at this layer.
        Dim 结果 As Bitmap = DirectCast(要应用更改对比度的图像.Clone(), Bitmap)
        结果.修改对比度(分量值, 亮度百分比)
        Return 结果
    End Function
    ''' <summary>
    ''' 将一张图像中的明暗亮度抽离为另一张图像的透明度，亮度越暗透明度越大
    ''' </summary>
    ''' <param name="要应用特效的图像">不会修改原图，会生成一张同等尺寸的图像，图像中的透明度根据明暗度进行过渡</param>
    ''' <param name="方式">此参数影响透明度的分布</param>
    ''' <returns></returns>
    <Extension> <Description("将一张图像中的明暗亮度应用为透明度，亮度越暗透明度越大")> Public Function 亮度应用为透明度(要应用特效的图像 As Bitmap, Optional 方式 As 处理方式 = 处理方式.暗度作为透明度) As Bitmap
        ' Working on a Clone is what keeps the promise in the parameter doc that the original
        ' image is not modified. Only the returned copy has its alpha rewritten.
        Dim 结果 As Bitmap = DirectCast(要应用特效的图像.Clone(), Bitmap)
        结果.明暗转透明度(方式)
        Return 结果
    End Function


#End Region

#End Region
End Module
End Namespace

' Image extension methods: each effect overload for `Image` clones the input, hands the clone to
' the same-named `Bitmap` method and returns the clone, so the caller's image is never passed to
' that method. Bitmap rotations follow the same clone-then-delegate pattern. The drawing methods
' are different: they copy the bitmap to 32-bit ARGB, apply opacity and optional grayscale to that
' copy, draw it onto a caller's `Graphics`, then dispose it. `Option Strict Off` is relied on
' here, both for implicit `Image`-to-`Bitmap` conversion and for a late-bound `Clone` call on an
' `Object`.
Option Strict Off
Option Explicit On
Option Infer Off

Imports System.Runtime.CompilerServices
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Net.WebClient
Imports System.Web.Script.Serialization

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "C 图片"

    ''' <summary>
    ''' 返回只保留指定色彩通道的图像.本方法会将原图像的描述文字一并复制.
    ''' </summary>
    ''' <param name="要应用保留色彩通道特效的图像"></param>
    ''' <param name="要保留的色彩通道"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 保留色彩通道(要应用保留色彩通道特效的图像 As Drawing.Image, ByVal 要保留的色彩通道 As 图形图像.色彩通道) As Drawing.Image
        ' The cast needs the clone to be a `Bitmap` at run time; a non-bitmap image such as a
        ' metafile throws `InvalidCastException` here. The `Bitmap` overload is then called as a
        ' statement on the clone, and that same clone is returned.
        Dim bmp As Bitmap = (CType(要应用保留色彩通道特效的图像.克隆副本, Bitmap))
        bmp.保留色彩通道(要保留的色彩通道)
        Return bmp
    End Function

    ''' <summary>
    ''' 用原图像的色调最佳匹配参考图像的色调.函数会在原图的色彩与参考图的色彩中寻找一个最佳拟合度的色彩并进行色调调整.
    ''' </summary>
    ''' <param name="要调整色调的图像"></param>
    ''' <param name="参考图"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 调整色调为参考图像的最佳匹配度(要调整色调的图像 As Drawing.Image, ByVal 参考图 As Drawing.Image) As Drawing.Image
        ' Both the clone and the reference image are cast to `Bitmap`, so both must be bitmaps;
        ' only the clone is passed as the target, and the reference is only read by the `Bitmap`
        ' overload.
        Dim bmp As Bitmap = (CType(要调整色调的图像.克隆副本, Bitmap))
        bmp.调整色调为参考图像的最佳匹配度(CType(参考图, Bitmap))
        Return bmp
    End Function


    ''' <summary>
    ''' 调整图像色相(单通道替换法)
    ''' </summary>
    ''' <param name="要调整色调的图像"></param>
    ''' <param name="红色百分比">红色通道所占比例.比例之和应为1.</param>
    ''' <param name="绿色百分比">绿色通道所占比例.比例之和应为1.</param>
    ''' <param name="蓝色百分比">蓝色通道所占比例.比例之和应为1.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 调整色调(要调整色调的图像 As Drawing.Image, 红色百分比 As Double, 绿色百分比 As Double, 蓝色百分比 As Double) As Drawing.Image
        ' The three percentages go through unchanged, with no check that they add up to 1; any
        ' normalising or clamping is left to the `Bitmap` overload.
        Dim bmp As Bitmap = (CType(要调整色调的图像.克隆副本, Bitmap))
        bmp.调整色调(红色百分比, 绿色百分比, 蓝色百分比)
        Return bmp
    End Function

    ''' <summary>
    ''' 重新设置图像的大小. (图像特效)
    ''' </summary>
    ''' <param name="要调整大小的图像"></param>
    ''' <param name="指定新的大小">使用System.Drawing.Size(item1,item2)构建新的大小.第一个参数表示宽度x,第二个表示高度y.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 调整大小(要调整大小的图像 As Drawing.Image, 指定新的大小 As Drawing.Size) As Drawing.Image
        ' The size is passed through as is; the width comes from `Size.Width` and the height from
        ' `Size.Height`.
        Dim img As Bitmap = (CType(要调整大小的图像.克隆副本, Bitmap))
        img.调整大小(指定新的大小)
        Return img
    End Function

    ''' <summary>
    ''' 缩放图像为指定的倍率大小.
    ''' </summary>
    ''' <param name="要调整大小的图像"></param>
    ''' <param name="倍率"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function 调整大小(要调整大小的图像 As Drawing.Image, ByVal 倍率 As Double) As Drawing.Image
        ' This overload is separate from the `Size` one above; the `Double` factor goes to the
        ' `Bitmap` method, which decides how the new size is derived from it.
        Dim img As Bitmap = (CType(要调整大小的图像.克隆副本, Bitmap))
        img.调整大小(倍率)
        Return img
    End Function


    ''' <summary>
    ''' Brightness, hue and saturation are read straight from the image cast to `Bitmap`; there is
    ''' no copy because the image is only read. A non-bitmap image fails the cast.
    ''' </summary>
    <Extension> Public Function 亮度(B As Drawing.Image) As Single
        Return CType(B, Bitmap).亮度()
    End Function

    <Extension> Public Function 色调(B As Drawing.Image) As Single
        Return CType(B, Bitmap).色调()
    End Function

    <Extension> Public Function 饱和度(B As Drawing.Image) As Single
        Return CType(B, Bitmap).饱和度()
    End Function

    ''' <summary>
    ''' 返回一个图像中不透明区域的Region和GraphicsPath(边缘将用描边后拆分圆形笔的方案收缩1px).
    ''' </summary>
    ''' <param name="图像">用来生成GraphicsPath的图像对象.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 非透明区域的Region和GraphicsPath(图像 As Drawing.Image, Optional ByVal 透明检测容差 As Single = 0.2, Optional ByVal 边缘扩展 As Integer = 1) As 图形图像.形状和路径
        ' This assignment works only because `Option Strict` is off: it is an implicit narrowing
        ' conversion, checked at run time. Both the tolerance and the edge values go to the
        ' `Bitmap` overload.
        Dim i As Bitmap = 图像
        Return i.非透明区域的Region和GraphicsPath(透明检测容差, 边缘扩展)
    End Function

    ''' <summary>
    ''' 克隆副本 (需要引用 System.Design.dll 库)
    ''' </summary>
    ''' <param name="源图像"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 克隆副本(源图像 As Drawing.Image) As Drawing.Image
        ' `Image.Clone` returns `Object`, so the result is cast back to `Image`; the actual
        ' runtime type (`Bitmap` or `Metafile`) is kept.
        Return CType(源图像.Clone, Drawing.Image)
    End Function

    ''' <summary>
    ''' 克隆副本。 (需要引用 System.Design.dll 库)
    ''' </summary>
    ''' <param name="源图像">原始图像</param>
    ''' <param name="克隆区域">将指定的部分图像克隆到一个新的图像中.与c#的"源图像.Clone"方法等效.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 克隆副本(源图像 As Drawing.Image, ByVal 克隆区域 As Rectangle) As Drawing.Image
        ' The full copy is taken first. The region is then cut from it through a late-bound
        ' `Clone(Rectangle, PixelFormat)` call, which only a `Bitmap` has at run time. The `Using`
        ' block disposes the full copy once the region copy has been created. The region keeps the
        ' source's pixel format.
        Using 完整副本 As Drawing.Image = CType(源图像.Clone(), Drawing.Image)
            Return CType(CObj(完整副本).Clone(克隆区域, 源图像.PixelFormat), Drawing.Image)
        End Using
    End Function

    ''' <summary>
    ''' 克隆副本。 (需要引用 System.Design.dll 库)
    ''' </summary>
    ''' <param name="源图像">原始图像</param>
    ''' <param name="克隆区域">将指定的部分图像克隆到一个新的图像中.与c#的"源图像.Clone"方法等效.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 克隆副本(源图像 As Drawing.Image, ByVal 克隆区域 As Rectangle, ByVal 像素格式 As System.Drawing.Imaging.PixelFormat) As Drawing.Image
        ' Same as the overload above, but the caller chooses the pixel format of the region copy.
        Using 完整副本 As Drawing.Image = CType(源图像.Clone(), Drawing.Image)
            Return CType(CObj(完整副本).Clone(克隆区域, 像素格式), Drawing.Image)
        End Using
    End Function

    ''' <summary>
    ''' 克隆副本。 (需要引用 System.Design.dll 库)
    ''' </summary>
    ''' <param name="源图像">原始图像</param>
    ''' <param name="克隆区域">将指定的部分图像克隆到一个新的图像中.与c#的"源图像.Clone"方法等效.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 克隆副本(源图像 As Drawing.Image, ByVal 克隆区域 As Drawing.RectangleF, ByVal 像素格式 As System.Drawing.Imaging.PixelFormat) As Drawing.Image
        ' A `RectangleF` makes late binding select the `Clone(RectangleF, PixelFormat)` overload,
        ' so fractional region bounds are accepted.
        Using 完整副本 As Drawing.Image = CType(源图像.Clone(), Drawing.Image)
            Return CType(CObj(完整副本).Clone(克隆区域, 像素格式), Drawing.Image)
        End Using
    End Function

    ''' <summary>
    ''' 指定图片的画布宽度.(漫画资源释放库)
    ''' </summary>
    ''' <param name="图像"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 宽度(图像 As Drawing.Image) As Integer
        ' Gives the width and height as extension calls; the drawing methods below use these for
        ' their default sizes.
        Return 图像.Width
    End Function

    ''' <summary>
    ''' 指定图片的画布高度.(漫画资源释放库)
    ''' </summary>
    ''' <param name="图像"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 高度(图像 As Drawing.Image) As Integer
        Return 图像.Height
    End Function

#End Region

#Region "C 系统默认"

    ''' <summary>
    ''' Returns a new point, because `Point` is a value type and `Pt` itself is not changed. For
    ''' example, (3,4) offset by 2 and -1 gives (5,3).
    ''' </summary>
    <Extension>
    Public Function 偏移(Pt As Drawing.Point, 偏移X As Integer, 偏移Y As Integer) As Drawing.Point
        Return New Point(Pt.X + 偏移X, Pt.Y + 偏移Y)
    End Function

    <Extension>
    Public Function 偏移(Pt As Drawing.Point, 偏移量 As Drawing.Point) As Drawing.Point
        Return New Point(Pt.X + 偏移量.X, Pt.Y + 偏移量.Y)
    End Function

    ''' <summary>
    ''' Same as the `Point` offset, but the X and Y values come from the module's own `坐标` type.
    ''' </summary>
    <Extension>
    Public Function 偏移(Pt As Drawing.Point, 偏移量 As 神扩展.坐标) As Drawing.Point
        Return New Point(Pt.X + 偏移量.X, Pt.Y + 偏移量.Y)
    End Function

#End Region

#Region "C 位图"

    ''' <summary>
    ''' 使图像绕中心旋转指定的角度. (图像特效)
    ''' </summary>
    ''' <param name="图像"></param>
    ''' <param name="旋转角度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 旋转(图像 As Drawing.Bitmap, ByVal 旋转角度 As Single) As Drawing.Bitmap
        ' `Bitmap.Clone` is used directly, with no `克隆副本` call; the clone is rotated in place and
        ' returned.
        Dim bmp As Drawing.Bitmap = CType(图像.Clone, Bitmap)
        bmp.旋转(旋转角度)
        Return bmp
    End Function

    ''' <summary>
    ''' 图片反转幅度.
    ''' </summary>
    ''' <param name="图像"></param>
    ''' <param name="旋转中心位置">指定旋转时的旋转中心点.</param>
    ''' <param name="旋转角度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 旋转(图像 As Drawing.Bitmap, ByVal 旋转中心位置 As Drawing.Point, ByVal 旋转角度 As Single) As Drawing.Bitmap
        ' The caller-given centre point is passed on with the angle to the in-place overload
        ' acting on the clone.
        Dim bmp As Bitmap = CType(图像.Clone, Bitmap)
        bmp.旋转(旋转中心位置, 旋转角度)
        Return bmp
    End Function

    ''' <summary>
    ''' 使图像绕中心旋转指定的角度. (图像特效)
    ''' </summary>
    ''' <param name="图像"></param>
    ''' <param name="旋转中心位置X">指定旋转时的旋转中心点.</param>
    ''' <param name="旋转中心位置Y">指定旋转时的旋转中心点.</param>
    ''' <param name="旋转角度"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> Public Function 旋转(图像 As Drawing.Bitmap, ByVal 旋转中心位置X As Integer, 旋转中心位置Y As Integer, ByVal 旋转角度 As Single) As Drawing.Bitmap
        ' Packs X and Y into a `Point` so this overload shares the centre-point path above.
        Dim bmp As Bitmap = CType(图像.Clone, Bitmap)
        bmp.旋转(New Point(旋转中心位置X, 旋转中心位置Y), 旋转角度)
        Return bmp
    End Function

    ''' <summary>
    ''' 绘制图像到指定的Graphics位图度面上.<para></para>
    ''' **由于翻页特效库不再使用.本重载目前只作为封装扩展库特效使用.**
    ''' </summary>
    ''' <param name="bmp">用作绘制到图形图像上的位图.该位图将具有一层灰色.</param>
    ''' <param name="画布">目标画布.凡是从Graphics.FromImage()返回的.都可以作为目标画布.</param>
    ''' <param name="左上角X">所绘制的目标区域的左上角X坐标.</param>
    ''' <param name="左上角Y">所绘制的目标区域的左上角Y坐标.</param>
    ''' <param name="透明度">绘制时的透明度. 0为完全透明,不可见. 否则为不同等级的透明度. 1完全显示,255完全不显示.</param>
    ''' <param name="绘制的宽度">目标区域的宽度.(拉伸宽度)</param>
    ''' <param name="绘制的高度">目标区域的高度.(拉伸高度)</param>
    ''' <param name="灰度效果"></param>
    ''' <param name="选取原图左上角X">选定原图的左上角[X]坐标. 一般的,选1到2个0置于此处.第三个及以后置于绘制的宽度参数.</param>
    ''' <param name="选取原图左上角Y">选定原图的左上角[Y]坐标. 一般的,选1到2个0置于此处.第三个及以后置于绘制的高度参数.</param>
    ''' <param name="选取宽度">指定原图中要选择要被绘制到目标区域的原图宽度. 当使用0,或第三个或更多的参数时可以从绘制的宽度开始指定.(请注意所指定的是对原有图像的选取.原有图像被选取以后才是应用绘制的.与原本的React中第一次指定高宽则为绘制目标区域的高宽并强制拉伸有本质的不同.)</param>
    ''' <param name="选取高度">指定原图中要选择要被绘制到目标区域的原图高度. 当使用0,或第三个或更多的参数时可以从绘制的高度开始指定.(请注意所指定的是对原有图像的选取.原有图像被选取以后才是应用绘制的.与原本的React中第一次指定高宽则为绘制目标区域的高宽并强制拉伸有本质的不同.)</param>
    ''' <remarks></remarks>
    <Extension> Public Sub 绘制到目标区域(bmp As Bitmap, ByRef 画布 As Graphics, ByVal 左上角X As Integer, 左上角Y As Integer, Optional ByVal 绘制的宽度 As Integer = 0, Optional ByVal 绘制的高度 As Integer = 0, Optional ByVal 选取原图左上角X As Integer = 0, Optional ByVal 选取原图左上角Y As Integer = 0, Optional ByVal 选取宽度 As Integer = 0, Optional ByVal 选取高度 As Integer = 0, Optional ByVal 透明度 As Single = 1.0F, Optional 灰度效果 As Boolean = False)
        ' Any exception inside is caught and dropped, so a failure, such as a bad source
        ' rectangle, draws nothing and the caller gets no signal.
        Try
            ' A zero or negative opacity returns before any copy is made, so nothing is drawn.
            If 透明度 <= 0 Then Exit Sub

            Dim Dst As New Point(左上角X, 左上角Y)

            ' Only an exact 0 selects the default; negative sizes are passed on to `DrawImage` as
            ' they are.
            Dim DW As Integer = 绘制的宽度
            If 绘制的宽度 = 0 Then DW = bmp.宽度

            Dim DH As Integer = 绘制的高度
            If 绘制的高度 = 0 Then DH = bmp.高度

            ' The source rectangle defaults to the whole bitmap. With a 200x100 bitmap drawn at
            ' (10,20) and all other values left at default, the full image is drawn 1:1 into
            ' (10,20,200,100). Setting the draw width to 400 and the selection width to 100
            ' stretches only the left 100 columns to 400 pixels wide.
            Dim 选取左上角X As Integer = 选取原图左上角X
            Dim 选取左上角Y As Integer = 选取原图左上角Y
            Dim 选取宽度1 As Integer = 选取宽度
            If 选取宽度 = 0 Then 选取宽度1 = bmp.宽度
            Dim 选取高度1 As Integer = 选取高度
            If 选取高度 = 0 Then 选取高度1 = bmp.高度

            ' The full bitmap is copied to 32-bit ARGB so that opacity and grayscale change the
            ' copy, which has an alpha channel, and not the caller's bitmap.
            Dim NBP As Bitmap = bmp.Clone(New Drawing.Rectangle(0, 0, bmp.宽度, bmp.高度), PixelFormat.Format32bppArgb)
            ' Opacity above 1 is clamped to 1. After this step, the value lies between 0 and 1.
            If 透明度 > 1 Then
                透明度 = 1
            End If
            ' The opacity pass runs only for partial transparency; at exactly 1 the pixel pass is
            ' skipped.
            If 透明度 <> 1 Then
                SetOpacity(NBP, 透明度)
            End If
            ' Grayscale is applied after opacity, to the same copy.
            If 灰度效果 = True Then CT图形图像.ToGrayscale(NBP)
            画布.DrawImage(NBP, New Drawing.Rectangle(Dst.X, Dst.Y, DW, DH), New Rectangle(选取左上角X, 选取左上角Y, 选取宽度1, 选取高度1), System.Drawing.GraphicsUnit.Pixel)
            ' The temporary copy is disposed after drawing; the caller's bitmap and canvas stay
            ' open.
            NBP.Dispose()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 绘制图像到指定的Graphics位图度面上.<para></para>
    ''' **由于翻页特效库不再使用.本重载目前只作为封装扩展库特效使用.**
    ''' </summary>
    ''' <param name="bmp">用作绘制到图形图像上的位图.该位图将具有一层灰色.</param>
    ''' <param name="画布">目标画布.凡是从Graphics.FromImage()返回的.都可以作为目标画布.</param>
    ''' <param name="坐标">所绘制的目标区域的左上角坐标</param>
    ''' <param name="透明度">绘制时的透明度. 0为完全透明,不可见. 否则为不同等级的透明度. 1完全显示,255完全不显示.</param>
    ''' <param name="绘制的宽度">目标区域的宽度.(拉伸宽度)</param>
    ''' <param name="绘制的高度">目标区域的高度.(拉伸高度)</param>
    ''' <param name="灰度效果"></param>
    ''' <param name="选取原图左上角X">选定原图的左上角[X]坐标. 一般的,选1到2个0置于此处.第三个及以后置于绘制的宽度参数.</param>
    ''' <param name="选取原图左上角Y">选定原图的左上角[Y]坐标. 一般的,选1到2个0置于此处.第三个及以后置于绘制的高度参数.</param>
    ''' <param name="选取宽度">指定原图中要选择要被绘制到目标区域的原图宽度. 当使用0,或第三个或更多的参数时可以从绘制的宽度开始指定.(请注意所指定的是对原有图像的选取.原有图像被选取以后才是应用绘制的.与原本的React中第一次指定高宽则为绘制目标区域的高宽并强制拉伸有本质的不同.)</param>
    ''' <param name="选取高度">指定原图中要选择要被绘制到目标区域的原图高度. 当使用0,或第三个或更多的参数时可以从绘制的高度开始指定.(请注意所指定的是对原有图像的选取.原有图像被选取以后才是应用绘制的.与原本的React中第一次指定高宽则为绘制目标区域的高宽并强制拉伸有本质的不同.)</param>
    ''' <remarks></remarks>
    <Extension>
    Public Sub 绘制到目标区域(bmp As Bitmap, ByRef 画布 As Graphics, 坐标 As Drawing.Point, Optional ByVal 绘制的宽度 As Integer = 0, Optional ByVal 绘制的高度 As Integer = 0, Optional ByVal 选取原图左上角X As Integer = 0, Optional ByVal 选取原图左上角Y As Integer = 0, Optional ByVal 选取宽度 As Integer = 0, Optional ByVal 选取高度 As Integer = 0, Optional ByVal 透明度 As Single = 1.0F, Optional 灰度效果 As Boolean = False)
        ' Splits the point into X and Y and forwards every other argument unchanged to the main
        ' overload.
        bmp.绘制到目标区域(画布, 坐标.X, 坐标.Y, 绘制的宽度, 绘制的高度, 选取原图左上角X, 选取原图左上角Y, 选取宽度, 选取高度, 透明度, 灰度效果)
    End Sub

    ''' <summary>
    ''' 绘制图像到指定的Graphics位图度面上.<para></para>
    ''' **由于翻页特效库不再使用.本重载目前只作为封装扩展库特效使用.**
    ''' </summary>
    ''' <param name="bmp">用作绘制到图形图像上的位图.该位图将具有一层灰色.</param>
    ''' <param name="画布">目标画布.凡是从Graphics.FromImage()返回的.都可以作为目标画布.</param>
    ''' <param name="坐标">所绘制的目标区域的左上角坐标</param>
    ''' <param name="透明度">绘制时的透明度. 0为完全透明,不可见. 否则为不同等级的透明度. 1完全显示,255完全不显示.</param>
    ''' <param name="绘制的宽度">目标区域的宽度.(拉伸宽度)</param>
    ''' <param name="绘制的高度">目标区域的高度.(拉伸高度)</param>
    ''' <param name="灰度效果"></param>
    ''' <param name="选取原图左上角X">选定原图的左上角[X]坐标. 一般的,选1到2个0置于此处.第三个及以后置于绘制的宽度参数.</param>
    ''' <param name="选取原图左上角Y">选定原图的左上角[Y]坐标. 一般的,选1到2个0置于此处.第三个及以后置于绘制的高度参数.</param>
    ''' <param name="选取宽度">指定原图中要选择要被绘制到目标区域的原图宽度. 当使用0,或第三个或更多的参数时可以从绘制的宽度开始指定.(请注意所指定的是对原有图像的选取.原有图像被选取以后才是应用绘制的.与原本的React中第一次指定高宽则为绘制目标区域的高宽并强制拉伸有本质的不同.)</param>
    ''' <param name="选取高度">指定原图中要选择要被绘制到目标区域的原图高度. 当使用0,或第三个或更多的参数时可以从绘制的高度开始指定.(请注意所指定的是对原有图像的选取.原有图像被选取以后才是应用绘制的.与原本的React中第一次指定高宽则为绘制目标区域的高宽并强制拉伸有本质的不同.)</param>
    ''' <remarks></remarks>
    <Extension>
    Public Sub 绘制到目标区域(bmp As Bitmap, ByRef 画布 As Graphics, 坐标 As 神扩展.坐标, Optional ByVal 绘制的宽度 As Integer = 0, Optional ByVal 绘制的高度 As Integer = 0, Optional ByVal 选取原图左上角X As Integer = 0, Optional ByVal 选取原图左上角Y As Integer = 0, Optional ByVal 选取宽度 As Integer = 0, Optional ByVal 选取高度 As Integer = 0, Optional ByVal 透明度 As Single = 1.0F, Optional 灰度效果 As Boolean = False)
        ' Same forwarding as the `Point` overload, using the X and Y of a `坐标`.
        bmp.绘制到目标区域(画布, 坐标.X, 坐标.Y, 绘制的宽度, 绘制的高度, 选取原图左上角X, 选取原图左上角Y, 选取宽度, 选取高度, 透明度, 灰度效果)
    End Sub

    ''' <summary>
    ''' 绘制图像到指定的Graphics位图度面上. <para></para>
    ''' **由于资源管理库不再使用.本重载目前只作为封装扩展库特效使用.**
    ''' </summary>
    ''' <param name="bmp">位图.</param>
    ''' <param name="画布">通过Graphics.FromImage()的到的画板.</param>
    ''' <param name="拉伸至画布大小">默认参数为True.如果为False.将以原始图像大小绘制并从左上角绘制.大于原始画布的部分不显示.</param>
    ''' <param name="透明度">1为默认的最高透明度.0为完全看不见.其他值均为透明渐变效果.</param>
    ''' <remarks></remarks>
    <Extension>
    Public Sub 绘制到(bmp As Bitmap, ByRef 画布 As Graphics, Optional ByVal 拉伸至画布大小 As Boolean = True, Optional 透明度 As Single = 1.0F, Optional 灰度效果 As Boolean = False)
        ' Errors are swallowed in the same way as in `绘制到目标区域`.
        Try
            If 透明度 <= 0 Then Exit Sub

            ' The target size comes from the canvas's visible clip bounds. The origin is ignored,
            ' because drawing always starts at (0,0).
            Dim Dst As Drawing.RectangleF = 画布.VisibleClipBounds
            '画布高宽
            Dim NW As Integer = CType(Dst.Width, Integer)
            ' `CType` from `Single` to `Integer` rounds to the nearest integer, with halves going
            ' to the even value, so a clip width of 100.5 gives 100.
            Dim NH As Integer = CType(Dst.Height, Integer)
            'X Y 被略去因为默认是0,0..
            '源图像高宽
            '判断是否与原图一样大小.
            If 拉伸至画布大小 = False Then
                '不拉伸
                NW = bmp.宽度
                ' Without stretching, the bitmap is drawn at its own size from the top-left
                ' corner, and any part beyond the clip is cut off.
                NH = bmp.高度
            End If

            ' This is a working ARGB copy, the same as in the region overload, so the effects
            ' never touch `bmp`.
            Dim NBP As Bitmap = bmp.Clone(New Drawing.Rectangle(0, 0, bmp.宽度, bmp.高度), PixelFormat.Format32bppArgb)
            ' Opacity above 1 becomes 1; values in the range 0 to 1 pass through, since 0 and
            ' below already returned.
            Dim Sx As Single = 1.0F
            If 透明度 > 1 Then
                Sx = 1.0F
            Else
                Sx = 透明度
            End If
            ' The opacity pass runs only when the value is below 1.
            If Sx <> 1 Then
                SetOpacity(NBP, Sx)
            End If
            ' Grayscale runs after opacity, on the copy.
            If 灰度效果 = True Then CT图形图像.ToGrayscale(NBP)

            画布.DrawImage(NBP, New Drawing.Rectangle(0, 0, NW, NH), New Rectangle(0, 0, bmp.宽度, bmp.高度), System.Drawing.GraphicsUnit.Pixel)

            ' The source rectangle here is always the whole bitmap. For a 50x50 bitmap on a
            ' 200x100 clip with stretching on, the image is scaled to 200x100.
            NBP.Dispose()
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Module
End Namespace

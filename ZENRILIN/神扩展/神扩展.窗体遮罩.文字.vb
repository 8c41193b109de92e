' Shows a text mask over a form by handing every argument, unchanged and in the same order, to
' 控件.Form窗体.显示窗体遮罩 and awaiting its task.
Imports System.Runtime.CompilerServices
Imports System.Drawing.Text
Imports System.Drawing
Imports System.ComponentModel
Imports System.Threading.Tasks
Imports ZENRILIN.DORVAZO
Imports ZENRILIN.DS列表
Imports System.Runtime.InteropServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "遮罩实现"

    ''' <summary>
    ''' <para>使用DSL引擎在遮罩上绘制居中的文字，不支持自动换行。</para>
    ''' </summary>
    <Description("使用DSL引擎在遮罩上绘制居中的文字，不支持自动换行。")>
    Public Async Function 显示窗体遮罩(ByVal 宿主窗体 As Form, 显示文字 As String, 文字颜色 As Color, 文字描边 As Color, 字体 As Font, Optional 字体渲染 As TextRenderingHint = TextRenderingHint.ClearTypeGridFit, Optional 遮罩暗度百分比 As Single = 0.8F, Optional 淡入效果 As Boolean = False, Optional 鼠标点击关闭遮罩 As Boolean = False, Optional ByVal Act As Func(Of 遮罩层, Task) = Nothing) As Task
        ' The optional values are already filled in by this function's own defaults before the
        ' call, so the callee's defaults never take effect.
        Await 控件.Form窗体.显示窗体遮罩(宿主窗体, 显示文字, 文字颜色, 文字描边, 字体, 字体渲染, 遮罩暗度百分比, 淡入效果, 鼠标点击关闭遮罩, Act)
    End Function


#End Region


End Module
End Namespace

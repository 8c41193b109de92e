' Shows a darkened mask layer over a host form, in two overloads of one shared async method. One
' overload takes controls, an overlay image and a click-through flag; the other takes text,
' colours and a font. Both check that the host can be covered and activate it. Each then creates a
' new 遮罩层 and awaits its ShowAsync or SetTextAsync, so the returned task finishes only when that
' call's task does. Any exception along the way is caught and discarded.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace ZENRILIN
Partial Public Class 控件
    Partial Public Class Form窗体
        ''' <summary>
        ''' 前提条件：设置窗体的TransparencyKey属性，为黑色（Color.Black），窗体为透明窗体。<para></para>
        ''' 使一个窗体呈现一个暗色遮罩，在遮罩上显示一个Control列表。这个窗体会变成模态对话框，即运行后堵塞程序直到遮罩销毁。遮罩会自动适应宿主窗体的移动，和大小改变。
        ''' </summary>
        ''' <param name="宿主窗体">指定要在哪个窗体上呈现遮罩。</param>
        ''' <param name="显示控件">指定在遮罩上显示什么控件。知识点：遮罩是一个窗体，这些控件都是放到这个窗体上显示。</param>
        ''' <param name="鼠标穿透">若为True，鼠标可以穿透遮罩，对遮罩下面的控件进行操作。</param>
        ''' <param name="叠加图像">可以空Nothing/null，若设置了值，在绘制显示控件前，会先绘制背景图，再绘制显示控件。背景图不会遮罩处理。</param>
        ''' <param name="叠加图像左上角坐标x">叠加图像在遮罩里的x坐标。</param>
        ''' <param name="叠加图像左上角坐标y">叠加图像在遮罩里的y坐标。</param>
        ''' <param name="遮罩暗度百分比">设置越大，遮罩下面的东西和窗体越显示不清楚。取值在0 - 1之间，包括0和1。</param>
        ''' <param name="淡入效果">使用透明度实现进场和退场的淡入淡出效果。</param>
        ''' <param name="鼠标点击关闭遮罩">若为True，鼠标点击遮罩后，遮罩自毁。鼠标穿透时无效。</param>
        ''' <param name="Act">可以ByRef修改遮罩，新增遮罩元素等高级功能。</param>
        Public Shared Async Function 显示窗体遮罩(宿主窗体 As Form, Optional 显示控件() As Control = Nothing,
                                    Optional 鼠标穿透 As Boolean = False, Optional 叠加图像 As Bitmap = Nothing,
                                    Optional 叠加图像左上角坐标x As Integer = 0, Optional 叠加图像左上角坐标y As Integer = 0,
                                    Optional 遮罩暗度百分比 As Single = 0.8F, Optional 淡入效果 As Boolean = False,
                                    Optional 鼠标点击关闭遮罩 As Boolean = False, Optional Act As Func(Of 遮罩层, Task) = Nothing
                                    ) As Task
            ' Any exception from the host checks, from Activate or from the awaited mask call is
            ' caught here and dropped. The caller's Await therefore always completes without an
            ' error.
            Try
                ' The mask is attempted only if the host is visible, has a window handle, and has
                ' a visible top-level control. If any check fails, nothing is shown and the task
                ' completes at once. Activate brings the host to the front before the mask is
                ' built.
                If 宿主窗体.Visible AndAlso 宿主窗体.IsHandleCreated AndAlso 宿主窗体.TopLevelControl IsNot Nothing AndAlso 宿主窗体.TopLevelControl.Visible Then
                    宿主窗体.Activate()
                    ' Each call builds its own 遮罩层, and every argument is passed through
                    ' unchanged, including the Act callback for further changes to the mask.
                    Await New 遮罩层().ShowAsync(宿主窗体, 显示控件, 鼠标穿透, 叠加图像, 叠加图像左上角坐标x, 叠加图像左上角坐标y, 遮罩暗度百分比, 淡入效果, 鼠标点击关闭遮罩, Act)
                End If
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' 前提条件：设置窗体的TransparencyKey属性，为黑色（Color.Black），窗体为透明窗体。<para></para>
        ''' 使一个窗体呈现一个暗色遮罩，在遮罩上显示一段DSL文本，绘制出来的文字是居中的，不支持自动换行。这个窗体会变成模态对话框，即运行后堵塞程序直到遮罩销毁。遮罩会自动适应宿主窗体的移动，和大小改变。
        ''' </summary>
        ''' <param name="宿主窗体">指定要在哪个窗体上呈现遮罩。</param>
        ''' <param name="显示文字">支持DSL。</param>
        ''' <param name="文字颜色">设置显示文字的外观颜色。</param>
        ''' <param name="文字描边">显示文字的描边颜色。</param>
        ''' <param name="字体">设置显示文字的字体。</param>
        ''' <param name="字体渲染">设置显示文字的文字渲染选项。</param>
        ''' <param name="遮罩暗度百分比">设置越大，遮罩下面的东西和窗体越显示不清楚。取值在0 - 1之间，包括0和1。</param>
        ''' <param name="淡入效果">使用透明度实现进场和退场的淡入淡出效果。</param>
        ''' <param name="鼠标点击关闭遮罩">若为True，鼠标点击遮罩后，遮罩自毁。</param>
        ''' <param name="Act">可以ByRef修改遮罩，新增遮罩元素等高级功能。</param>
        <Description("使用DSL引擎在遮罩上绘制居中的文字，不支持自动换行。")>
        Public Shared Async Function 显示窗体遮罩(宿主窗体 As Form, 显示文字 As String, 文字颜色 As Color, 文字描边 As Color, 字体 As Font,
                                    Optional 字体渲染 As TextRenderingHint = TextRenderingHint.ClearTypeGridFit,
                                    Optional 遮罩暗度百分比 As Single = 0.8F, Optional 淡入效果 As Boolean = False,
                                    Optional 鼠标点击关闭遮罩 As Boolean = False, Optional Act As Func(Of 遮罩层, Task) = Nothing
                                    ) As Task
            ' This guard matches the control overload: failures are ignored, so awaiting callers
            ' continue normally.
            Try
                ' The visibility and handle checks are the same as in the control-list overload,
                ' so both overloads skip a hidden or handle-less host alike.
                If 宿主窗体.Visible AndAlso 宿主窗体.IsHandleCreated AndAlso 宿主窗体.TopLevelControl IsNot Nothing AndAlso 宿主窗体.TopLevelControl.Visible Then
                    宿主窗体.Activate()
                    ' The text overload takes no control list, overlay image or click-through
                    ' flag; what SetTextAsync does about those is up to it.
                    Await New 遮罩层().SetTextAsync(宿主窗体, 显示文字, 文字颜色, 文字描边, 字体, 字体渲染, 遮罩暗度百分比, 淡入效果, 鼠标点击关闭遮罩, Act)
                End If
            Catch ex As Exception
            End Try
        End Function

    End Class
End Class
End Namespace

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    Partial Public Class 文本编辑器
        ''' <summary>
        ''' True: the result is the typed text even when a choice list is set.
        ''' </summary>
        Public Property 手动输入 As Boolean
        ''' <summary>
        ''' True: the dialog shows the box that switches between typing and choosing.
        ''' </summary>
        Public Property 允许切换 As Boolean
        ''' <summary>
        ''' The text box's font; Nothing keeps the dialog's own.
        ''' </summary>
        Public Property 字体 As Font
        Public Property 只读 As Boolean
    End Class

End Module
End Namespace

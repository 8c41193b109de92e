Namespace ZENRILIN.Win32API
    Partial Public MustInherit Class User
        ''' <summary>
        ''' 窗口动画的方式 (user32 AnimateWindow 的 dwFlags), 可组合
        ''' </summary>
        <Flags>
        Public Enum 窗口动画 As Integer
            从左到右 = &H1
            从右到左 = &H2
            从上到下 = &H4
            从下到上 = &H8
            从中心展开 = &H10
            隐藏 = &H10000
            激活 = &H20000
            滑动 = &H40000
            淡入淡出 = &H80000
        End Enum
    End Class
End Namespace

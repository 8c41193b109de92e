Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    Public Sub 计时开始()
        _stopwatch.Restart()
    End Sub

    Public Sub 计时结束()
        _stopwatch.Stop()
    End Sub

    ''' <summary>
    ''' 距离最近的一次计时开始时已经经过了的时间
    ''' </summary>
    Public Function 计时时间() As Long
        ' 计时开始 restarts the stopwatch, so this covers only the interval since the latest start.
        Return _stopwatch.ElapsedMilliseconds
    End Function

End Module
End Namespace

Namespace ZENRILIN

    ''' <summary>公用函数: waiting and background work used by 反射.对象监视器 (__.4.vb)</summary>
    Partial Public Module 公用函数

        ''' <summary>等待指定毫秒；处理窗口消息为 True 时等待期间处理消息</summary>
        Public Sub Sleep(毫秒 As Integer, 处理窗口消息 As Boolean)
            If Not 处理窗口消息 Then
                Threading.Thread.Sleep(毫秒)
                Return
            End If
            Dim 结束 = Date.Now.AddMilliseconds(毫秒)
            While Date.Now < 结束
                Application.DoEvents()
                Threading.Thread.Sleep(1)
            End While
        End Sub

        ''' <summary>在后台线程中执行 操作 (进程退出时不等待)</summary>
        Public Function 任务(操作 As Action) As Threading.Thread
            Dim 线程 As New Threading.Thread(Sub() 操作()) With {.IsBackground = True}
            线程.Start()
            Return 线程
        End Function

    End Module

End Namespace

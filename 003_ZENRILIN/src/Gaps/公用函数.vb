Namespace ZENRILIN

    ''' <summary>公用函数: background work used by 反射.对象监视器 (__.4.vb)</summary>
    Partial Public Module 公用函数

        ''' <summary>在后台线程中执行 操作 (进程退出时不等待)</summary>
        Public Function 任务(操作 As Action) As Threading.Thread
            Dim 线程 As New Threading.Thread(Sub() 操作()) With {.IsBackground = True}
            线程.Start()
            Return 线程
        End Function

    End Module

End Namespace

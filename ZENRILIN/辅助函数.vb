' Module 辅助函数, named by 图形图像.天气图 (图形图像.天气图像和枚举.vb) and declared nowhere.
Namespace ZENRILIN
    Friend Module 辅助函数
        ''' <summary>A message for the developer, not the user: it goes to the trace listeners only.</summary>
        Friend Sub 隐藏提示(消息 As String)
            Trace.WriteLine(消息)
        End Sub
    End Module
End Namespace

Namespace ZENRILIN

    ''' <summary>调试: debug output of the library's error paths (反射.序列化.vb)</summary>
    Partial Public Module 调试

        ''' <summary>把消息写到调试输出 (DebugView 等可见)，标题和分类在前</summary>
        Public Sub 信息框(消息 As String, 标题 As String, 分类 As String, 详情 As Object)
            Trace.WriteLine(String.Join(" ", {分类, 标题, 消息}.Where(Function(s) Not String.IsNullOrEmpty(s))))
        End Sub

    End Module

End Namespace

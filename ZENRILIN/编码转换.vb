Namespace ZENRILIN

    ''' <summary>编码转换: the separator the 解析转换 messages put around a name (解析转换.Bytes解析包.vb)</summary>
    Public Module 编码转换
        Public Const 分隔符PLUS As String = """"
    End Module

End Namespace

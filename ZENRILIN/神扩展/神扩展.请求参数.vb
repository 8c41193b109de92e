Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    Partial Public NotInheritable Class 请求参数

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A parameter with name and value, as the conversions of 神扩展.计时器与矩形.vb make it.
        ''' </summary>
        Public Sub New(名称 As String, 值 As String)
            _Name = 名称
            _Value = 值
        End Sub

    End Class

End Module
End Namespace

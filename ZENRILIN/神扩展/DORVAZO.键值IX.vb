Namespace ZENRILIN.神扩展
Partial Public Module DORVAZO

    ''' <summary>
    ''' 键值对九
    ''' </summary>
    <Serializable()> Public NotInheritable Class 键值IX(Of 值类型1, 值类型2, 值类型3, 值类型4, 值类型5, 值类型6, 值类型7, 值类型8, 值类型9)
        ''' <summary>
        ''' The name is a plain public field, and nothing in this class checks it or keeps it
        ''' unique.
        ''' </summary>
        Public 键名称 As String
        Public 值 As 值类型1
        Public 值2 As 值类型2
        Public 值3 As 值类型3
        Public 值4 As 值类型4
        Public 值5 As 值类型5
        Public 值6 As 值类型6
        Public 值7 As 值类型7
        Public 值8 As 值类型8
        Public 值9 As 值类型9
        Public Overrides Function ToString() As String
            ' Nothing values print as empty text, so key "a" with values 1 to 9 gives
            ' "a,1,2,3,4,5,6,7,8,9".
            Return $"{键名称},{值},{值2},{值3},{值4},{值5},{值6},{值7},{值8},{值9}"
        End Function
    End Class

End Module
End Namespace

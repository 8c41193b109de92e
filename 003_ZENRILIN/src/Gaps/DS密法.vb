Namespace ZENRILIN
    ''' <summary>
    ''' DS密法: the project's own text cipher (加密/解密 with a key, output that survives transfer).
    ''' Its algorithm is not in the source and is not recreated here; the calls fail with
    ''' NotSupportedException rather than produce text in another format.
    ''' </summary>
    Public NotInheritable Class DS密法

        Public Function 加密(S As String, Key As String) As String
            Throw New NotSupportedException("DS密法")
        End Function

        Public Function 解密(S As String, Key As String) As String
            Throw New NotSupportedException("DS密法")
        End Function

    End Class
End Namespace

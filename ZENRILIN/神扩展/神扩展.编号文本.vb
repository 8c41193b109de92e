Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 文本: the text numbered 编号 in the library's hidden string table (README: "ZENRILIN: hidden
    ''' strings and proxy sites"). The table is not in the source; the text stays hidden and the
    ''' lookup gives an empty string.
    ''' </summary>
    <Extension>
    Friend Function 文本(编号 As Integer) As String
        Return String.Empty
    End Function

End Module
End Namespace

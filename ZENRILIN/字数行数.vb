Namespace ZENRILIN
    ''' <summary>
    ''' 一段文本的字数和行数 (result of 字数和行数)
    ''' </summary>
    Public Class 字数行数
        Public 字数 As Integer
        Public 行数 As Integer
    End Class
End Namespace

Namespace ZENRILIN
Partial Public Class 系统信息

    ''' <summary>The language table that PopulateLocales (系统信息.语言列表.填充.vb) fills: LCID and name per language.</summary>
    Private Shared ReadOnly 语言列表 As New List(Of ID和语言)

End Class
End Namespace

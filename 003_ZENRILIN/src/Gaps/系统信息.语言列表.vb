Namespace ZENRILIN
Partial Public Class 系统信息

    ''' <summary>The language table that PopulateLocales (ZENRILIN.系统信息.vb) fills: LCID and name per language.</summary>
    Private Shared ReadOnly 语言列表 As New List(Of ID和语言)

End Class
End Namespace

Option Strict On
Option Explicit On

' The resource set ABCMethod: 拼音字符 is the pinyin table (a DS-format IniDictionary(Of String()),
' read by 解析转换.字符与拼音). The source does not ship it and it is not built here, so the
' resource set is absent and 拼音字符 throws MissingManifestResourceException.
Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Class ABCMethod

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ABCMethod", GetType(ABCMethod).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property 拼音字符() As Byte()
            Get
                Return CType(ResourceManager.GetObject("拼音字符"), Byte())
            End Get
        End Property

    End Class

End Namespace

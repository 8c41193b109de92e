Option Strict On
Option Explicit On

' The resource set ABCMethod (My/ABCMethod.resx). 拼音字符 is the pinyin table 解析转换.字符与拼音 reads: a
' DS-format IniDictionary(Of String()) from each CJK character (U+4E00-U+9FFF) to its readings. The
' table ships as plain text, My/Resources/拼音字符.txt, one "字=reading,reading" line per character
' (readings without tone marks, ü as v), taken from the Unihan database's kMandarin and
' kHanyuPinyin fields; this property builds the DS-format bytes from it.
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
                Dim 表 As New Global.ZENRILIN.神扩展.DORVAZO.IniDictionary(Of String())
                Dim 项集合 As Global.System.Collections.Generic.ICollection(Of Global.ZENRILIN.神扩展.DORVAZO.键值(Of String())) = 表
                For Each 行 As String In ResourceManager.GetString("拼音字符").Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    Dim i As Integer = 行.IndexOf("="c)
                    项集合.Add(New Global.ZENRILIN.神扩展.DORVAZO.键值(Of String()) With {.键名称 = 行.Substring(0, i), .值 = 行.Substring(i + 1).Split(","c)})
                Next
                Return Global.ZENRILIN.神扩展.神扩展.序列化成Bytes数组_DS格式(表)
            End Get
        End Property

    End Class

End Namespace

' Stand-in for StrConv of Visual Basic's run-time library (Microsoft.VisualBasic.Strings.StrConv), whose
' conversions VbStrConv.TraditionalChinese and SimplifiedChinese throw PlatformNotSupportedException under
' Mono. Compiled into ZENRILIN: a module of the namespace ZENRILIN, so the library's StrConv calls (all in
' ZENRILIN or a namespace inside it) find this member before the project import Microsoft.VisualBasic.
' The two Chinese conversions change each character by the table My.Resources.简繁字符 (from the Unicode
' Han database's kTraditionalVariant/kSimplifiedVariant fields); every other conversion is handed on.
Namespace ZENRILIN
    Friend Module 简繁转换
        Private _简转繁, _繁转简 As Dictionary(Of Char, Char)

        Friend Function StrConv(str As String, Conversion As VbStrConv, Optional LocaleID As Integer = 0) As String
            Const 中文 As VbStrConv = VbStrConv.TraditionalChinese Or VbStrConv.SimplifiedChinese
            If (Conversion And 中文) = 0 OrElse (Conversion And 中文) = 中文 OrElse str Is Nothing Then
                Return Global.Microsoft.VisualBasic.Strings.StrConv(str, Conversion, LocaleID)
            End If
            If _简转繁 Is Nothing Then
                Dim 行 = My.Resources.简繁字符.Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                _繁转简 = 对照(行(1))
                _简转繁 = 对照(行(0))
            End If
            Dim 表 = If((Conversion And VbStrConv.TraditionalChinese) <> 0, _简转繁, _繁转简)
            Dim 结果 = New String(str.Select(Function(c) If(表.ContainsKey(c), 表(c), c)).ToArray())
            Dim 其余 = Conversion And Not 中文
            Return If(其余 = VbStrConv.None, 结果, Global.Microsoft.VisualBasic.Strings.StrConv(结果, 其余, LocaleID))
        End Function

        ''' <summary>The character pairs of one line (from, to) as a dictionary.</summary>
        Private Function 对照(行 As String) As Dictionary(Of Char, Char)
            Dim 表 As New Dictionary(Of Char, Char)
            For i = 0 To 行.Length - 2 Step 2
                表(行(i)) = 行(i + 1)
            Next
            Return 表
        End Function
    End Module
End Namespace

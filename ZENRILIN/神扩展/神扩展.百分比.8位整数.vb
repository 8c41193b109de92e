' Formats a current value as a percentage of a maximum, with a fixed number of decimal places.
' Each overload follows the same path: a zero maximum short-circuits to a zero string. Otherwise
' the ratio times 100 is rounded and rendered with the invariant culture, so the separator is a
' dot. The result is then split at that dot, and the fraction is trimmed or zero-padded to the
' requested width. The SByte and Decimal overloads without the flag never append a percent sign.
Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展
#Region "百分比"
        ''' <summary>
        ''' Example: 1 of 3 at 2 places gives 33.333… rounded to 33.33 and returns "33.33%". A
        ''' current value above the maximum yields more than 100.
        ''' </summary>
        Public Function 百分比(当前值 As Byte, 最大值 As Byte, Optional 保留小数位 As UInteger = 2,
                               Optional 追加百分比符号 As Boolean = True) As String
            Dim 小数位数 As Integer
            小数位数 = CInt(保留小数位)
            Dim 计算结果, 值前, 值后, 值2 As String
            ' Dividing with / gives a Double. Math.Round on a Double accepts only 0 to 15 digits
            ' and rounds midpoints to even by default.
            Dim 结果 As Double
            ' A zero maximum avoids dividing by zero and returns zero at the same width, e.g. 2
            ' places gives "0.00%".
            If 最大值 = 0 Then
                Dim p小数位数 = If(保留小数位 <> 0, "." & StrDup(小数位数, "0"), "")
                Return "0" & p小数位数 & If(追加百分比符号, "%", "")
            End If
            结果 = Math.Round(当前值 / 最大值 * 100, 小数位数) : 计算结果 = 结果.ToString(System.Globalization.CultureInfo.InvariantCulture)
            ' A whole result such as 50 has no dot, so one is appended and the split always yields
            ' two parts.
            If Not 计算结果.Contains(".") Then 计算结果 = 计算结果 & "."
            Dim 分割结果 = 计算结果.Split("."c)
            值后 = 分割结果(1)
            ' The empty fraction left by "50." becomes "0" and is then padded, so 1 of 2 returns
            ' "50.00%".
            If String.IsNullOrEmpty(值后) Then 值后 = "0"
            ' Forces the fraction to exactly 小数位数 digits.
            If 值后.Length > 小数位数 Then
                值后 = 值后.Substring(0, 小数位数)
            ElseIf 值后.Length < 小数位数 Then
                值后 = 值后.PadRight(小数位数, "0"c)
            End If
            值前 = 分割结果(0)
            ' With zero places only the integer part is kept, so 1 of 2 returns "50".
            If 小数位数 <> 0 Then 值前 = 值前 & "." & 值后
            值2 = 值前 & If(追加百分比符号, "%", "")
            Return 值2
        End Function

        ''' <summary>
        ''' Same steps as the Byte overload, but no percent sign is added. Negative inputs give a
        ''' signed result, e.g. -1 of 4 returns "-25.00".
        ''' </summary>
        Public Function 百分比(当前值 As SByte, 最大值 As SByte, Optional 保留小数位 As UInteger = 2) As String
            Dim 小数位数 As Integer
            小数位数 = CInt(保留小数位)
            Dim 计算结果, 值前, 值后, 值2 As String
            Dim 结果 As Double
            If 最大值 = 0 Then
                Dim p小数位数 = If(保留小数位 <> 0, "." & StrDup(小数位数, "0"), "")
                Return "0" & p小数位数
            End If
            结果 = Math.Round(当前值 / 最大值 * 100, 小数位数) : 计算结果 = 结果.ToString(System.Globalization.CultureInfo.InvariantCulture)
            If Not 计算结果.Contains(".") Then 计算结果 = 计算结果 & "."
            Dim 分割结果 = 计算结果.Split("."c)
            值后 = 分割结果(1)
            If String.IsNullOrEmpty(值后) Then 值后 = "0"
            If 值后.Length > 小数位数 Then
                值后 = 值后.Substring(0, 小数位数)
            ElseIf 值后.Length < 小数位数 Then
                值后 = 值后.PadRight(小数位数, "0"c)
            End If
            值前 = 分割结果(0)
            If 小数位数 <> 0 Then 值前 = 值前 & "." & 值后
            值2 = 值前
            Return 值2
        End Function

        ''' <summary>
        ''' Signed overload that can append the percent sign and is otherwise identical to the Byte
        ''' version.
        ''' </summary>
        Public Function 百分比(当前值 As SByte, 最大值 As SByte, Optional 保留小数位 As UInteger = 2,
                               Optional 追加百分比符号 As Boolean = True) As String
            Dim 小数位数 As Integer
            Dim 计算结果, 值前, 值后, 值2 As String
            小数位数 = CInt(保留小数位)
            Dim 结果 As Double
            If 最大值 = 0 Then
                Dim p小数位数 = If(保留小数位 <> 0, "." & StrDup(小数位数, "0"), "")
                Return "0" & p小数位数 & If(追加百分比符号, "%", "")
            End If
            结果 = Math.Round(当前值 / 最大值 * 100, 小数位数) : 计算结果 = 结果.ToString(System.Globalization.CultureInfo.InvariantCulture)
            If Not 计算结果.Contains(".") Then 计算结果 = 计算结果 & "."
            Dim 分割结果 = 计算结果.Split("."c)
            值后 = 分割结果(1)
            If String.IsNullOrEmpty(值后) Then 值后 = "0"
            If 值后.Length > 小数位数 Then
                值后 = 值后.Substring(0, 小数位数)
            ElseIf 值后.Length < 小数位数 Then
                值后 = 值后.PadRight(小数位数, "0"c)
            End If
            值前 = 分割结果(0)
            If 小数位数 <> 0 Then 值前 = 值前 & "." & 值后
            值2 = 值前 & If(追加百分比符号, "%", "")
            Return 值2
        End Function

        ''' <summary>
        ''' Decimal arithmetic avoids binary rounding error, and Math.Round on a Decimal accepts up
        ''' to 28 digits. Trailing zeros carried in the Decimal's scale are absorbed by the padding
        ''' step.
        ''' </summary>
        Public Function 百分比(当前值 As Decimal, 最大值 As Decimal, Optional 保留小数位 As UInteger = 2) As String
            Dim 小数位数 As Integer
            Dim 计算结果, 值前, 值后, 值2 As String
            小数位数 = CInt(保留小数位)
            Dim 结果 As Decimal
            If 最大值 = 0 Then
                Dim p小数位数 = If(保留小数位 <> 0, "." & StrDup(小数位数, "0"), "")
                Return "0" & p小数位数
            End If
            结果 = Math.Round(当前值 / 最大值 * 100D, 小数位数) : 计算结果 = 结果.ToString(System.Globalization.CultureInfo.InvariantCulture)
            If Not 计算结果.Contains(".") Then 计算结果 = 计算结果 & "."
            Dim 分割结果 = 计算结果.Split("."c)
            值后 = 分割结果(1)
            If String.IsNullOrEmpty(值后) Then 值后 = "0"
            If 值后.Length > 小数位数 Then
                值后 = 值后.Substring(0, 小数位数)
            ElseIf 值后.Length < 小数位数 Then
                值后 = 值后.PadRight(小数位数, "0"c)
            End If
            值前 = 分割结果(0)
            If 小数位数 <> 0 Then 值前 = 值前 & "." & 值后
            值2 = 值前
            Return 值2
        End Function
#End Region
    End Module
End Namespace

' Formats the ratio of two integers as a percentage string with a fixed number of decimal places.
' The integers can be signed 64-bit, unsigned 64-bit or byte values, and each method is an
' extension on the current value. Every overload divides in Double, rounds, prints with the
' invariant culture, then splits at the decimal point and pads or cuts the fractional digits to
' the requested count. A zero maximum skips the division and yields zero with that many decimals.
' The ULong and Byte overloads without the flag never append a percent sign.
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展

#Region "进度/百分比"

        ''' <summary>
        ''' 返回百分比,  例：61.29%（追加百分比符号）,  61.29（追加百分比符号为False时，不追加百分比符号）
        ''' </summary>
        <Extension()>
        Public Function 百分比(当前值 As Long, 最大值 As Long,
                              Optional 保留小数位 As UInt32 = 2,
                              Optional 追加百分比符号 As Boolean = True) As String
            Dim 值 As String
            Dim 精度 As Integer
            Dim d As Double
            Dim v As String
            Dim vs As String()
            Dim s As String

            精度 = 保留小数位

            ' A zero maximum goes to the Else branch, so no division by zero occurs; any nonzero
            ' value, including a negative Long, takes the division path.
            If 最大值 Then
                ' Math.Round accepts 0 to 15 digits, so a 保留小数位 above 15 makes it throw. Example:
                ' 1 of 3 at 2 places gives 33.333… rounded to 33.33.
                d = Math.Round(1.0 * 当前值 / 最大值 * 100, 精度)
                ' The invariant culture guarantees "." as the separator that the split below
                ' relies on, whatever the thread culture is.
                v = d.ToString(System.Globalization.CultureInfo.InvariantCulture)
                ' Whole results such as 50 print as "50". Appending "." makes the split always
                ' yield a second element, so vs(1) exists.
                If Not v.Contains(".") Then
                    v = v & "."
                End If
                vs = v.Split(".")
                s = vs(1)

                ' For "50." the fraction is empty. It becomes "0" here, and padding below turns it
                ' into "00", giving "50.00".
                If String.IsNullOrEmpty(s) Then
                    s = "0"
                End If

                ' Rounding already limits the digits, so cutting mostly happens when 精度 is 0: the
                ' filler "0" is cut to an empty string.
                If s.Length > 精度 Then
                    s = s.Substring(0, 精度)
                ElseIf s.Length < 精度 Then
                    s = s.PadRight(精度, "0"c)
                End If


                ' With zero places only the integer part is kept, so 1 of 2 gives "50" rather than
                ' "50.".
                If 精度 Then
                    v = vs(0) & "." & s

                Else
                    v = vs(0)
                End If


                If 追加百分比符号 Then
                    值 = v & "%"
                Else
                    值 = v
                End If

            Else '最大值为0
                ' The zero-maximum result ignores 当前值: with 2 places it is "0.00%", with 0 places
                ' "0%".
                If 追加百分比符号 Then
                    If 保留小数位 Then
                        值 = "0." & StrDup(精度, "0") & "%"
                    Else
                        值 = "0%"
                    End If

                Else
                    If 保留小数位 Then
                        值 = "0." & StrDup(精度, "0")
                    Else
                        值 = "0"
                    End If
                End If

            End If

            Return 值
        End Function

        ''' <summary>
        ''' 返回百分比,  例：61.29（不追加百分比符号）
        ''' </summary>
        <Extension()>
        Public Function 百分比(当前值 As ULong, 最大值 As ULong, Optional 保留小数位 As UInt32 = 2) As String
            Dim 值 As String
            Dim 精度 As Integer
            Dim d As Double
            Dim v As String
            Dim vs As String()
            Dim 新 As String

            精度 = 保留小数位

            If 最大值 Then
                ' Both ULong values become Double before dividing, so operands above 2^53 lose low
                ' digits, though the ratio stays close.
                d = Math.Round(1.0 * 当前值 / 最大值 * 100, 精度)
                v = d.ToString(System.Globalization.CultureInfo.InvariantCulture)
                If Not v.Contains(".") Then
                    v = v & "."
                End If
                vs = v.Split(".")
                新 = vs(1)

                If String.IsNullOrEmpty(新) Then
                    新 = "0"
                End If

                If 新.Length > 精度 Then
                    新 = 新.Substring(0, 精度)
                ElseIf 新.Length < 精度 Then
                    新 = 新.PadRight(精度, "0"c)
                End If


                ' Same rule as the signed overload: zero places drop the separator and keep only
                ' the integer part.
                If 精度 Then
                    v = vs(0) & "." & 新
                Else
                    v = vs(0)
                End If

                值 = v

            Else '最大值为0
                If 保留小数位 Then
                    值 = "0." & StrDup(精度, "0")
                Else
                    值 = "0"
                End If
            End If

            ' This overload has no flag and returns the number without a percent sign.
            Return 值
        End Function

        ''' <summary>
        ''' 返回百分比,  例：61.29%（追加百分比符号）,  61.29（追加百分比符号为False时，不追加百分比符号）
        ''' </summary>
        <Extension()>
        Public Function 百分比(当前值 As ULong, 最大值 As ULong,
                              Optional 保留小数位 As UInt32 = 2,
                              Optional 追加百分比符号 As Boolean = True) As String
            Dim 值 As String
            Dim 精度 As Integer
            Dim d As Double
            Dim v As String
            Dim vs As String()
            Dim s As String, b As String

            精度 = 保留小数位

            If 最大值 Then
                d = Math.Round(1.0 * 当前值 / 最大值 * 100, 精度)
                v = d.ToString(System.Globalization.CultureInfo.InvariantCulture)
                If Not v.Contains(".") Then
                    v = v & "."
                End If
                vs = v.Split(".")
                s = vs(1)

                If String.IsNullOrEmpty(s) Then
                    s = "0"
                End If

                If s.Length > 精度 Then
                    s = s.Substring(0, 精度)
                ElseIf s.Length < 精度 Then
                    s = s.PadRight(精度, "0"c)
                End If

                If 精度 Then
                    b = vs(0) & "." & s
                Else
                    b = vs(0)
                End If

                ' The sign is appended after the digits are fixed, so 1 of 4 at 2 places gives
                ' "25.00%".
                If 追加百分比符号 Then
                    值 = b & "%"
                Else
                    值 = b
                End If

            Else '最大值为0
                If 追加百分比符号 Then
                    If 保留小数位 Then
                        值 = "0." & StrDup(精度, "0") & "%"
                    Else
                        值 = "0%"
                    End If

                Else
                    If 保留小数位 Then
                        值 = "0." & StrDup(精度, "0")
                    Else
                        值 = "0"
                    End If
                End If

            End If

            Return 值
        End Function

        ''' <summary>
        ''' 返回百分比,  例：61.29（不追加百分比符号）
        ''' </summary>
        <Extension()>
        Public Function 百分比(当前值 As Byte, 最大值 As Byte, Optional 保留小数位 As UInt32 = 2) As String
            Dim 值 As String
            Dim 精度 As Integer
            Dim d As Double
            Dim v As String
            Dim vs As String()
            Dim s As String, t As String

            精度 = 保留小数位

            If 最大值 Then
                ' Byte inputs are at most 255, so they convert to Double exactly and only the
                ' rounding shapes the result.
                d = Math.Round(1.0 * 当前值 / 最大值 * 100, 精度)
                v = d.ToString(System.Globalization.CultureInfo.InvariantCulture)
                If Not v.Contains(".") Then
                    v = v & "."
                End If
                vs = v.Split(".")
                s = vs(1)

                If String.IsNullOrEmpty(s) Then
                    s = "0"
                End If

                If s.Length > 精度 Then
                    s = s.Substring(0, 精度)
                ElseIf s.Length < 精度 Then
                    s = s.PadRight(精度, "0"c)
                End If

                If 精度 Then
                    t = vs(0) & "." & s

                Else
                    t = vs(0)
                End If

                值 = t

            Else
                ' A zero maximum again yields "0" followed by 精度 zeros, with no percent sign.
                If 保留小数位 Then
                    值 = "0." & StrDup(精度, "0")
                Else
                    值 = "0"
                End If
            End If

            Return 值
        End Function

#End Region

    End Module
End Namespace

' Formats the ratio of two integers as percentage text with a fixed number of decimal places, with
' overloads for Short, UShort and Int32 inputs, some of which append a percent sign. Each overload
' divides with the / operator, which yields a Double even for integer operands, multiplies by 100
' and rounds. It then prints the number in invariant culture and rebuilds the fractional part so
' it has exactly the requested number of digits. A zero maximum returns a zero string before any
' division, and the overloads share no state.
Imports System.Globalization
Imports System.IO.Compression
Imports System.Management.Instrumentation

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展
#Region "百分比"

        ''' <summary>
        ''' 返回百分比
        ''' </summary>
        ''' <param name="当前值">概念：当前值/最大值 = 百分比</param>
        ''' <param name="最大值">概念：当前值/最大值 = 百分比</param>
        ''' <param name="保留小数位">默认保留2位</param>
        ''' <param name="追加百分比符号">默认追加百分比符号</param>
        ''' <returns></returns>
        Public Function 百分比(ByVal 当前值 As Short, ByVal 最大值 As Short, Optional ByVal 保留小数位 As UInteger = 2, Optional 追加百分比符号 As Boolean = True) As String
            '算法：当前值/最大值 * 100 = 百分比
            Dim 保留小数位数 As Integer = 保留小数位
            '-----------最大值为0时 直接给出 0 加上保留的小数位
            If 最大值 = 0 Then
                ' A zero maximum skips the division: 3 digits give "0.000", 0 digits give just
                ' "0", and "%" follows when requested.
                Dim 保留小数位示例 As String = If(保留小数位 <> 0, $".{StrDup(保留小数位数, "0")}", "")
                Return $"0{保留小数位示例}{If(追加百分比符号, "%", "")}"
            End If

            ' Math.Round rounds half to even by default, so 1 of 8 with 0 digits gives 12.5, which
            ' rounds to 12, not 13; the digit count must be between 0 and 15 or Math.Round throws.
            Dim 百分比值 As Double = Math.Round(当前值 / 最大值 * 100, 保留小数位数)
            ' Invariant culture makes "." the decimal separator whatever the current locale, which
            ' the split below depends on.
            Dim 百分比文本 As String = 百分比值.ToString(CultureInfo.InvariantCulture)
            '--------整数没有小数点 主动加上
            If Not 百分比文本.Contains(".") Then
                百分比文本 &= "."
            End If
            ' After the dot is appended the text always has one, so the split yields an integer
            ' part and a fraction part: 1 of 2 gives "50." and splits into "50" and "".
            Dim 百分比防止抹零 As String() = 百分比文本.Split("."c)
            '-----以 .  为分割  取出小数位
            Dim 百分比文本小数 As String = 百分比防止抹零(1)
            ' An empty fraction becomes "0" and is then padded, so 1 of 2 with 2 digits ends as
            ' "50.00".
            If String.IsNullOrEmpty(百分比文本小数) Then
                百分比文本小数 = "0"
            End If
            '-----------小数位多了就截断  少了就补0
            If 百分比文本小数.Length > 保留小数位数 Then
                百分比文本小数 = 百分比文本小数.Substring(0, 保留小数位数)
            ElseIf 百分比文本小数.Length < 保留小数位数 Then
                百分比文本小数 = 百分比文本小数.PadRight(保留小数位数, "0"c)
            End If
            Dim 百分比文本小数前的值 As String = $"{百分比防止抹零(0)}"
            ' With 0 digits the fraction is cut to an empty string and dropped with its dot, so 1
            ' of 3 yields just "33".
            If 保留小数位数 <> 0 Then
                百分比文本小数前的值 = $"{百分比文本小数前的值}.{百分比文本小数}"
            End If
            Return $"{百分比文本小数前的值}{If(追加百分比符号, "%", "")}"
        End Function
        ''' <summary>
        ''' Follows the same steps as the Short overload but never adds a percent sign, including in
        ''' the zero-maximum case.
        ''' </summary>
        Public Function 百分比(ByVal 当前值 As UShort, ByVal 最大值 As UShort, Optional ByVal 保留小数位 As UInteger = 2) As String
            '算法：当前值/最大值 * 100 = 百分比
            Dim 保留小数位数 As Integer = 保留小数位
            '-----------最大值为0时 直接给出 0 加上保留的小数位
            If 最大值 = 0 Then
                Dim 保留小数位示例 As String = If(保留小数位 <> 0, $".{StrDup(保留小数位数, "0")}", "")
                Return $"0{保留小数位示例}"
            End If

            Dim 百分比值 As Double = Math.Round(当前值 / 最大值 * 100, 保留小数位数)
            Dim 百分比文本 As String = 百分比值.ToString(CultureInfo.InvariantCulture)
            '--------整数没有小数点 主动加上
            If Not 百分比文本.Contains(".") Then
                百分比文本 &= "."
            End If
            Dim 百分比防止抹零 As String() = 百分比文本.Split("."c)
            '-----以 .  为分割  取出小数位
            Dim 百分比文本小数 As String = 百分比防止抹零(1)
            If String.IsNullOrEmpty(百分比文本小数) Then
                百分比文本小数 = "0"
            End If
            '-----------小数位多了就截断  少了就补0
            If 百分比文本小数.Length > 保留小数位数 Then
                百分比文本小数 = 百分比文本小数.Substring(0, 保留小数位数)
            ElseIf 百分比文本小数.Length < 保留小数位数 Then
                百分比文本小数 = 百分比文本小数.PadRight(保留小数位数, "0"c)
            End If
            Dim 百分比文本小数前的值 As String = $"{百分比防止抹零(0)}"
            If 保留小数位数 <> 0 Then
                百分比文本小数前的值 = $"{百分比文本小数前的值}.{百分比文本小数}"
            End If
            Return 百分比文本小数前的值
        End Function
        ''' <summary>
        ''' Unsigned form of the Short overload with the optional percent sign; with a nonzero
        ''' maximum the result is never negative.
        ''' </summary>
        Public Function 百分比(ByVal 当前值 As UShort, ByVal 最大值 As UShort, Optional ByVal 保留小数位 As UInteger = 2, Optional 追加百分比符号 As Boolean = True) As String
            '算法：当前值/最大值 * 100 = 百分比
            Dim 保留小数位数 As Integer = 保留小数位
            '-----------最大值为0时 直接给出 0 加上保留的小数位
            If 最大值 = 0 Then
                Dim 保留小数位示例 As String = If(保留小数位 <> 0, $".{StrDup(保留小数位数, "0")}", "")
                Return $"0{保留小数位示例}{If(追加百分比符号, "%", "")}"
            End If

            Dim 百分比值 As Double = Math.Round(当前值 / 最大值 * 100, 保留小数位数)
            Dim 百分比文本 As String = 百分比值.ToString(CultureInfo.InvariantCulture)
            '--------整数没有小数点 主动加上
            If Not 百分比文本.Contains(".") Then
                百分比文本 &= "."
            End If
            Dim 百分比防止抹零 As String() = 百分比文本.Split("."c)
            '-----以 .  为分割  取出小数位
            Dim 百分比文本小数 As String = 百分比防止抹零(1)
            If String.IsNullOrEmpty(百分比文本小数) Then
                百分比文本小数 = "0"
            End If
            '-----------小数位多了就截断  少了就补0
            If 百分比文本小数.Length > 保留小数位数 Then
                百分比文本小数 = 百分比文本小数.Substring(0, 保留小数位数)
            ElseIf 百分比文本小数.Length < 保留小数位数 Then
                百分比文本小数 = 百分比文本小数.PadRight(保留小数位数, "0"c)
            End If
            Dim 百分比文本小数前的值 As String = $"{百分比防止抹零(0)}"
            If 保留小数位数 <> 0 Then
                百分比文本小数前的值 = $"{百分比文本小数前的值}.{百分比文本小数}"
            End If
            Return $"{百分比文本小数前的值}{If(追加百分比符号, "%", "")}"
        End Function
        ''' <summary>
        ''' Int32 form without a percent sign, where 1,000,000,000 of 2,000,000,000 gives "50.00"
        ''' because the division happens in Double.
        ''' </summary>
        Public Function 百分比(ByVal 当前值 As Int32, ByVal 最大值 As Int32, Optional ByVal 保留小数位 As UInt32 = 2) As String
            '算法：当前值/最大值 * 100 = 百分比
            Dim 保留小数位数 As Int32 = 保留小数位
            '-----------最大值为0时 直接给出 0 加上保留的小数位
            If 最大值 = 0 Then
                Return $"0{If(保留小数位 <> 0, $".{StrDup(保留小数位数, "0")}", "")}"
            End If

            ' Signed inputs keep their sign through rounding and splitting, so -1 of 3 gives
            ' "-33.33".
            Dim 百分比值 As Double = Math.Round(当前值 / 最大值 * 100, 保留小数位数)
            Dim 百分比文本 As String = 百分比值.ToString(CultureInfo.InvariantCulture)
            '--------整数没有小数点 主动加上
            If 百分比文本.Contains(".") = False Then
                百分比文本 &= "."
            End If
            Dim 百分比防止抹零 As String() = 百分比文本.Split("."c)
            '-----以 .  为分割  取出小数位
            Dim 百分比文本小数 As String = 百分比防止抹零(1)
            If String.IsNullOrEmpty(百分比文本小数) Then
                百分比文本小数 = "0"
            End If
            '-----------小数位多了就截断  少了就补0
            If 百分比文本小数.Length > 保留小数位数 Then
                百分比文本小数 = 百分比文本小数.Substring(0, 保留小数位数)
            ElseIf 百分比文本小数.Length < 保留小数位数 Then
                百分比文本小数 = 百分比文本小数.PadRight(保留小数位数, "0"c)
            End If
            Dim 百分比文本小数前的值 As String = $"{百分比防止抹零(0)}"
            If 保留小数位数 <> 0 Then
                百分比文本小数前的值 = $"{百分比文本小数前的值}.{百分比文本小数}"
            End If
            Return 百分比文本小数前的值
        End Function
#End Region

    End Module
End Namespace

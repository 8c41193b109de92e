' Formats one number as a percentage of another, as text with a fixed number of decimal places.
' Four overloads, for Decimal, Single and Double, all follow the same path: divide, scale by 100,
' round with Math.Round, render with the invariant culture, then split at the point to pad or cut
' the fraction to exactly the requested digits. A zero maximum returns a zero string of the same
' shape. Two overloads take a flag to drop the % sign; the other two always append it.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    Public Function 百分比(
                         ByVal 当前值 As Decimal,
                         ByVal 最大值 As Decimal,
                         Optional ByVal 保留小数位 As UInt32 = 2,
                         Optional ByVal 追加百分比符号 As Boolean = True) As String
        ' CInt throws OverflowException above Integer.MaxValue, and Math.Round accepts at most 28
        ' digits for Decimal and 15 for Double, so larger counts fail before any text is built.
        Dim 取小数位数 As Integer = CInt(保留小数位)
        ' Avoids dividing by zero. With 2 places this returns "0.00%", and with 0 places it
        ' returns "0%".
        If 最大值 = 0 Then
            Return "0" + If(保留小数位 <> 0, "." + StrDup(取小数位数, "0"), "") + If(追加百分比符号, "%", "")
        End If
        ' Example: 1 of 3 gives 33.333…, which rounds to 33.33 with 2 places.
        Dim 结果 As Decimal = 当前值 / 最大值 * 100D
        结果 = Math.Round(结果, 取小数位数)
        ' Invariant culture keeps "." as the separator on every locale, which the Split below
        ' depends on.
        Dim 结果文本 As String = 结果.ToString(System.Globalization.CultureInfo.InvariantCulture)
        ' A whole result such as 50 becomes "50.", so the split always yields a second element.
        If Not 结果文本.Contains(".") Then
            结果文本 = 结果文本 + "."
        End If
        '这里拆分一下结果,保证计算进度的最后一位小数是第指定位,而不是不包括0
        Dim 结果文本数组() As String = 结果文本.Split("."c)
        结果文本 = 结果文本数组(0)
        Dim 小数点后文本 As String = 结果文本数组(1)

        ' The empty fraction from "50." becomes "0", which is then padded; with 2 places the
        ' output is "50.00".
        If String.IsNullOrEmpty(小数点后文本) Then
            '没有小数部分时补0
            小数点后文本 = "0"
        End If

        ' Padding gives the fixed width. Cutting covers a fraction still longer than requested; it
        ' drops digits without rounding them.
        If 小数点后文本.Length < 取小数位数 Then
            '小数点后0补齐
            小数点后文本 = 小数点后文本.PadRight(取小数位数, "0"c)
        ElseIf 小数点后文本.Length > 取小数位数 Then '超出的位数截去
            小数点后文本 = 小数点后文本.Substring(0, 取小数位数)
        End If
        '重新拼接,添加符号
        If 取小数位数 <> 0 Then
            结果文本 = 结果文本 + "." + 小数点后文本
        End If

        ' With the flag off, only the number is returned, for example "33.33".
        Return 结果文本 + If(追加百分比符号, "%", "")
    End Function
    '百分比计算(Single)
    Public Function 百分比(
                         ByVal 当前值 As Single,
                         ByVal 最大值 As Single,
                         Optional ByVal 保留小数位 As UInt32 = 2) As String
        ' This overload has no sign flag and always ends in "%".
        Dim 取小数位数 As Integer = CInt(保留小数位)
        If 最大值 = 0 Then
            Return "0" + If(保留小数位 <> 0, "." + StrDup(取小数位数, "0"), "") + "%"
        End If
        ' The division runs in Single precision and is only widened to Double before rounding.
        Dim 结果 As Double = 当前值 / 最大值 * 100
        结果 = Math.Round(结果, 取小数位数)
        Dim 结果文本 As String = 结果.ToString(System.Globalization.CultureInfo.InvariantCulture)
        If Not 结果文本.Contains(".") Then
            结果文本 = 结果文本 + "."
        End If
        '这里拆分一下结果,保证计算进度的最后一位小数是第指定位,而不是不包括0
        Dim 结果文本数组() As String = 结果文本.Split("."c)
        结果文本 = 结果文本数组(0)
        Dim 小数点后文本 As String = 结果文本数组(1)
        If String.IsNullOrEmpty(小数点后文本) Then
            '没有小数部分时补0
            小数点后文本 = "0"
        End If

        If 小数点后文本.Length < 取小数位数 Then
            '小数点后0补齐
            小数点后文本 = 小数点后文本.PadRight(取小数位数, "0"c)
        ElseIf 小数点后文本.Length > 取小数位数 Then
            '超出的位数截去
            小数点后文本 = 小数点后文本.Substring(0, 取小数位数)
        End If
        '重新拼接
        If 取小数位数 <> 0 Then
            结果文本 = 结果文本 + "." + 小数点后文本
        End If
        ' Always appends "%", unlike the overload that takes the flag.
        Return 结果文本 + "%"
    End Function

    Public Function 百分比(
                         ByVal 当前值 As Single,
                         ByVal 最大值 As Single,
                         Optional ByVal 保留小数位 As UInt32 = 2,
                         Optional ByVal 追加百分比符号 As Boolean = True) As String
        ' Same steps as the other Single overload, except that the "%" depends on the flag.
        Dim 取小数位数 As Integer = CInt(保留小数位)
        If 最大值 = 0 Then
            Return "0" + If(保留小数位 <> 0, "." + StrDup(取小数位数, "0"), "") + If(追加百分比符号, "%", "")
        End If
        Dim 结果 As Double = 当前值 / 最大值 * 100
        结果 = Math.Round(结果, 取小数位数)
        Dim 结果文本 As String = 结果.ToString(System.Globalization.CultureInfo.InvariantCulture)
        If Not 结果文本.Contains(".") Then
            结果文本 = 结果文本 + "."
        End If
        '这里拆分一下结果,保证计算进度的最后一位小数是第指定位,而不是不包括0
        Dim 结果文本数组() As String = 结果文本.Split("."c)
        结果文本 = 结果文本数组(0)
        Dim 小数点后文本 As String = 结果文本数组(1)

        If String.IsNullOrEmpty(小数点后文本) Then
            '没有小数部分时补0
            小数点后文本 = "0"
        End If

        If 小数点后文本.Length < 取小数位数 Then
            '小数点后0补齐
            小数点后文本 = 小数点后文本.PadRight(取小数位数, "0"c)
        ElseIf 小数点后文本.Length > 取小数位数 Then
            '超出的位数截去
            小数点后文本 = 小数点后文本.Substring(0, 取小数位数)
        End If
        '重新拼接,添加符号
        If 取小数位数 <> 0 Then
            结果文本 = 结果文本 + "." + 小数点后文本
        End If
        ' The flag only decides the suffix. The digits match the flagless Single overload.
        Return 结果文本 + If(追加百分比符号, "%", "")
    End Function
    '百分比计算(Double)
    '当前值,最大值,小数点位数
    Public Function 百分比(
                         ByVal 当前值 As Double,
                         ByVal 最大值 As Double,
                         Optional ByVal 保留小数位 As UInt32 = 2) As String
        ' The Double overload rounds with at most 15 digits; more throws in Math.Round.
        Dim 取小数位数 As Integer = CInt(保留小数位)
        If 最大值 = 0 Then
            Return "0" + If(保留小数位 <> 0, "." + StrDup(取小数位数, "0"), "") + "%"
        End If
        ' Double keeps full precision here, but values that cannot be stored exactly can still
        ' round unexpectedly at midpoints.
        Dim 结果 As Double = 当前值 / 最大值 * 100.0
        结果 = Math.Round(结果, 取小数位数)
        Dim 结果文本 As String = 结果.ToString(System.Globalization.CultureInfo.InvariantCulture)
        If Not 结果文本.Contains(".") Then
            结果文本 = 结果文本 + "."
        End If
        '这里拆分一下结果,保证计算进度的最后一位小数是第指定位,而不是不包括0
        Dim 结果文本数组() As String = 结果文本.Split("."c)
        结果文本 = 结果文本数组(0)
        Dim 小数点后文本 As String = 结果文本数组(1)

        If String.IsNullOrEmpty(小数点后文本) Then
            '没有小数部分时补0
            小数点后文本 = "0"
        End If
        If 小数点后文本.Length < 取小数位数 Then
            '小数点后0补齐
            小数点后文本 = 小数点后文本.PadRight(取小数位数, "0"c)
        ElseIf 小数点后文本.Length > 取小数位数 Then
            '超出的位数截去
            小数点后文本 = 小数点后文本.Substring(0, 取小数位数)
        End If
        '重新拼接
        If 取小数位数 <> 0 Then
            结果文本 = 结果文本 + "." + 小数点后文本
        End If
        ' Always appends "%".
        Return 结果文本 + "%"
    End Function

End Module
End Namespace

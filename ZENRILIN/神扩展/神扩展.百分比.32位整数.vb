' Four overloads of 百分比, for Integer, UInteger and Long pairs, turn a ratio into percentage text.
' Each one divides, scales by 100 and rounds to the requested digit count. It then prints the
' value with the invariant culture so the decimal separator is always '.', splits the text there,
' and forces the fraction to exactly that many digits. The parts are assembled through
' ResourceTextLookup format templates. Overloads that take 追加百分比符号 append "%" on request, while
' the others return only the number.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 将任意数字转换为百分比，默认返回最多2位百分比小数，返回结果为文本型
    ''' </summary>
    ''' <param name="当前值">被转换的值</param>
    ''' <param name="最大值">1个单位的最大值</param>
    ''' <param name="保留小数位">保留的百分比小数位数</param>
    ''' <param name="追加百分比符号">是否追加百分比符号</param>
    ''' <returns>
    ''' </returns>
    Public Function 百分比(ByVal 当前值 As Integer, ByVal 最大值 As Integer, Optional 保留小数位 As UInt32 = 2, Optional 追加百分比符号 As Boolean = True) As String
        Dim tmp As String
        Dim fl_tmp As Double
        ' CInt throws OverflowException if 保留小数位 exceeds Int32.MaxValue. Math.Round also throws
        ' ArgumentOutOfRangeException for more than 15 digits.
        Dim intDian As Integer = CInt(保留小数位) '小数点 后
        ' A zero 最大值 skips the division entirely and returns a fixed result built from templates.
        If 最大值 <> 0 Then
            ' VB's "/" converts both operands to Double, so 1 and 3 give 33.333… rather than 0.
            ' Math.Round defaults to banker's rounding, so midpoints go to the even digit.
            fl_tmp = Math.Round(当前值 / 最大值 * 100, intDian)
            tmp = fl_tmp.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            ' The fractional part is included only when digits were requested: the resolved unit
            ' text is repeated intDian times. The percent sign follows the flag.
            Return String.Format(ResourceTextLookup.Resolve(7772, ResourceTextLookup.Handler), If(保留小数位 <> 0, String.Format(ResourceTextLookup.Resolve(5672, ResourceTextLookup.Handler), StrDup(intDian, ResourceTextLookup.Resolve(2934, ResourceTextLookup.Handler))), ""), If(追加百分比符号, "%", ""))
        End If
        ' NewArr(1) is read after the split, so tmp must contain a separator. Whole results such
        ' as 50 print with none.
        If Not tmp.Contains(ResourceTextLookup.Resolve(516, ResourceTextLookup.Handler)) Then
            tmp = tmp & ResourceTextLookup.Resolve(516, ResourceTextLookup.Handler)
        End If
        Dim NewArr As String()
        ' For example, 1 and 8 with 2 digits give 12.5, which splits into "12" and "5".
        NewArr = tmp.Split(New Char() {"."c})
        Dim NewNum0 As String
        NewNum0 = NewArr(1)
        If String.IsNullOrEmpty(NewNum0) Then
            NewNum0 = ResourceTextLookup.Resolve(2934, ResourceTextLookup.Handler)
        End If
        ' The fraction is forced to exactly intDian characters. In the example, "5" is padded to
        ' "50", while "33" from 1/3 is left unchanged.
        If (NewNum0.Length > intDian) Then
            NewNum0 = NewNum0.Substring(0, intDian)
        ElseIf (NewNum0.Length < intDian) Then
            NewNum0 = NewNum0.PadRight(intDian, "0"c)
        End If
        Dim NewNum As String = String.Format(ResourceTextLookup.Resolve(2770, ResourceTextLookup.Handler), NewArr(0))
        ' With zero digits, only the integer part is used, so the fraction computed above is
        ' discarded.
        If intDian <> 0 Then
            NewNum = String.Format(ResourceTextLookup.Resolve(3534, ResourceTextLookup.Handler), NewNum, NewNum0)
        End If
        ' The integer-and-fraction text is combined with the optional "%" in a final template.
        Return String.Format(ResourceTextLookup.Resolve(2362, ResourceTextLookup.Handler), NewNum, If(追加百分比符号, "%", ""))
    End Function

    ''' <summary>
    ''' Same steps as the Integer overload, but with no percent-sign option. It returns the
    ''' assembled number directly.
    ''' </summary>
    Public Function 百分比(ByVal 当前值 As UInteger, ByVal 最大值 As UInteger, Optional 保留小数位 As UInteger = 2) As String
        Dim tmp As String
        Dim fl_tmp As Double
        Dim intDian As Integer = CInt(保留小数位) '小数点 后
        If 最大值 <> 0 Then
            ' Both UIntegers widen to Double before dividing, so large unsigned values do not
            ' wrap.
            fl_tmp = Math.Round(当前值 / 最大值 * 100, intDian)
            tmp = fl_tmp.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            ' This uses a different zero-maximum template from the flagged overloads, taking only
            ' the fraction argument.
            Return String.Format(ResourceTextLookup.Resolve(7760, ResourceTextLookup.Handler), If(保留小数位 <> 0, String.Format(ResourceTextLookup.Resolve(5672, ResourceTextLookup.Handler), StrDup(intDian, ResourceTextLookup.Resolve(2934, ResourceTextLookup.Handler))), ""))
        End If
        If Not tmp.Contains(ResourceTextLookup.Resolve(516, ResourceTextLookup.Handler)) Then
            tmp = tmp & ResourceTextLookup.Resolve(516, ResourceTextLookup.Handler)
        End If
        Dim NewArr As String()
        NewArr = tmp.Split(New Char() {"."c})
        Dim NewNum0 As String
        ' Index 1 is safe only because the separator check above guarantees a second element.
        NewNum0 = NewArr(1)
        If String.IsNullOrEmpty(NewNum0) Then
            NewNum0 = ResourceTextLookup.Resolve(2934, ResourceTextLookup.Handler)
        End If
        If (NewNum0.Length > intDian) Then
            NewNum0 = NewNum0.Substring(0, intDian)
        ElseIf (NewNum0.Length < intDian) Then
            NewNum0 = NewNum0.PadRight(intDian, "0"c)
        End If
        Dim NewNum As String = String.Format(ResourceTextLookup.Resolve(2770, ResourceTextLookup.Handler), NewArr(0))
        If intDian <> 0 Then
            NewNum = String.Format(ResourceTextLookup.Resolve(3534, ResourceTextLookup.Handler), NewNum, NewNum0)
        End If
        ' No percent sign and no final template here, unlike the flagged overloads.
        Return NewNum
    End Function

    ''' <summary>
    ''' Same UInteger parameters as the overload above, plus the percent-sign flag. It produces its
    ''' result exactly as the Integer version does.
    ''' </summary>
    Public Function 百分比(ByVal 当前值 As UInteger, ByVal 最大值 As UInteger, Optional 保留小数位 As UInteger = 2, Optional 追加百分比符号 As Boolean = True) As String
        Dim tmp As String
        Dim fl_tmp As Double
        Dim intDian As Integer = CInt(保留小数位) '小数点 后
        If 最大值 <> 0 Then
            fl_tmp = Math.Round(当前值 / 最大值 * 100, intDian)
            tmp = fl_tmp.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            ' The zero-maximum case mirrors the Integer overload, including the flag-controlled
            ' "%".
            Return String.Format(ResourceTextLookup.Resolve(7772, ResourceTextLookup.Handler), If(保留小数位 <> 0, String.Format(ResourceTextLookup.Resolve(5672, ResourceTextLookup.Handler), StrDup(intDian, ResourceTextLookup.Resolve(2934, ResourceTextLookup.Handler))), ""), If(追加百分比符号, "%", ""))
        End If
        If Not tmp.Contains(ResourceTextLookup.Resolve(516, ResourceTextLookup.Handler)) Then
            tmp = tmp & ResourceTextLookup.Resolve(516, ResourceTextLookup.Handler)
        End If
        Dim NewArr As String()
        NewArr = tmp.Split(New Char() {"."c})
        Dim NewNum0 As String
        NewNum0 = NewArr(1)
        If String.IsNullOrEmpty(NewNum0) Then
            NewNum0 = ResourceTextLookup.Resolve(2934, ResourceTextLookup.Handler)
        End If
        If (NewNum0.Length > intDian) Then
            NewNum0 = NewNum0.Substring(0, intDian)
        ElseIf (NewNum0.Length < intDian) Then
            NewNum0 = NewNum0.PadRight(intDian, "0"c)
        End If
        Dim NewNum As String = String.Format(ResourceTextLookup.Resolve(2770, ResourceTextLookup.Handler), NewArr(0))
        If intDian <> 0 Then
            NewNum = String.Format(ResourceTextLookup.Resolve(3534, ResourceTextLookup.Handler), NewNum, NewNum0)
        End If
        ' The final template receives the number and either "%" or an empty string.
        Return String.Format(ResourceTextLookup.Resolve(2362, ResourceTextLookup.Handler), NewNum, If(追加百分比符号, "%", ""))
    End Function


    ''' <summary>
    ''' Long overload without a percent sign. The Long values are divided as Double, so very large
    ''' magnitudes lose precision before rounding.
    ''' </summary>
    Public Function 百分比(ByVal 当前值 As Long, ByVal 最大值 As Long, Optional 保留小数位 As UInteger = 2) As String
        Dim tmp As String
        Dim fl_tmp As Double
        Dim intDian As Integer = CInt(保留小数位) '小数点 后
        If 最大值 <> 0 Then
            fl_tmp = Math.Round(当前值 / 最大值 * 100, intDian)
            tmp = fl_tmp.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            ' Zero 最大值 returns the same number-only template used by the UInteger overload without
            ' the flag.
            Return String.Format(ResourceTextLookup.Resolve(7760, ResourceTextLookup.Handler), If(保留小数位 <> 0, String.Format(ResourceTextLookup.Resolve(5672, ResourceTextLookup.Handler), StrDup(intDian, ResourceTextLookup.Resolve(2934, ResourceTextLookup.Handler))), ""))
        End If
        If Not tmp.Contains(ResourceTextLookup.Resolve(516, ResourceTextLookup.Handler)) Then
            tmp = tmp & ResourceTextLookup.Resolve(516, ResourceTextLookup.Handler)
        End If
        Dim NewArr As String()
        NewArr = tmp.Split(New Char() {"."c})
        Dim NewNum0 As String
        NewNum0 = NewArr(1)
        If String.IsNullOrEmpty(NewNum0) Then
            NewNum0 = ResourceTextLookup.Resolve(2934, ResourceTextLookup.Handler)
        End If
        ' Truncation keeps at most intDian fractional characters. It does not round again;
        ' rounding already happened in Math.Round.
        If (NewNum0.Length > intDian) Then
            NewNum0 = NewNum0.Substring(0, intDian)
        ElseIf (NewNum0.Length < intDian) Then
            NewNum0 = NewNum0.PadRight(intDian, "0"c)
        End If
        Dim NewNum As String = String.Format(ResourceTextLookup.Resolve(2770, ResourceTextLookup.Handler), NewArr(0))
        If intDian <> 0 Then
            NewNum = String.Format(ResourceTextLookup.Resolve(3534, ResourceTextLookup.Handler), NewNum, NewNum0)
        End If
        ' The assembled number is returned without any percent sign.
        Return NewNum
    End Function

End Module
End Namespace

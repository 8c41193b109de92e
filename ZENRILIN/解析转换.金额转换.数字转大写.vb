' Spells a Decimal money amount as a capital Chinese RMB string. The amount's absolute value is
' rounded to two decimals and turned into text, then one pass walks its integer digits left to
' right. Each digit gets its capital form from 转换大写数字 and the unit for its position from the
' right, plus 万 and 亿 group markers. Then 圆 and the 角 and 分 digits are appended. A flag carries
' "the previous digit was zero" between iterations, so a run of zeros becomes one 零.
Namespace ZENRILIN
Partial Public Class 解析转换
    Partial Public Class 金额转换
        ''' <summary>
        ''' Returns an empty string when the amount is too large, and whatever was built so far if
        ''' any step throws, since the Catch is empty.
        ''' </summary>
        Public Shared Function 数字金额转人民币大写(ByVal 要转换的数字 As Decimal) As String
            '<summary>
            '将金额转换为大写金额表现
            '</summary>
            '<param name="要转换的数字">要转换的数字</param>
            Dim 要转换的字符串 As String
            ' Absolute amount rounded to cents; every digit below is read back from its text form.
            Dim i As Double
            ' intGrpLen counts integer digits; m is 0 after a zero digit and 1 otherwise; k is the
            ' length of the text of i.
            Dim intGrpLen, k, m, p, r As Integer
            Dim strGrp As String
            Dim n As Decimal

            要转换的字符串 = ""
            Try
                ' Fix truncates toward zero, so the length of n's text is the integer digit count,
                ' plus one for the minus sign when negative.
                n = Fix(要转换的数字)
                intGrpLen = Len(n.ToString)
                i = Math.Abs(要转换的数字)
                ' Formatting to "0.00" and reading it back rounds to two decimals; CStr later
                ' drops trailing zeros, so 12.50 becomes "12.5" and k is 4.
                i = Val(Format(Math.Abs(i), "0.00"))
                k = Len(Trim(CStr(i)))
                m = 1
                ' Thirteen integer digits is the most that the position checks below handle.
                If i > 9999999999999.99 Then
                    Return 要转换的字符串
                End If
                If 要转换的数字 < 0 Then
                    要转换的字符串 = 要转换的字符串 & "负"
                    ' Removes the counted minus sign; with a zero integer part the count drops to
                    ' zero or below, so the integer loop does nothing.
                    If Int(i) <> 0 Then
                        intGrpLen = intGrpLen - 1
                    Else
                        intGrpLen = intGrpLen - 2
                    End If
                End If
                If i = 0 Then
                    要转换的字符串 = 要转换的字符串 & "零"
                End If
                ' intGrpLen - p + 1 is the digit's position from the right: 1 is units, 5 is 万, 9
                ' is 亿, 13 is 万亿.
                For p = 1 To intGrpLen
                    strGrp = Right(Left(Trim(CStr(i)), p), 1)
                    ' In a two-digit number starting with 1, the 1 is not spelled, so 15 reads as
                    ' 拾 followed by five.
                    If Not (p = 1 And intGrpLen = 2 And Val(strGrp) = 1) Then
                        If Val(strGrp) <> 0 Then
                            ' After one or more zeros, the next nonzero digit gets a single 零 in
                            ' front. Example 100500: the 1 at position 6 gets 拾 and, since
                            ' position 5 is zero, 万; zeros at positions 5 and 4 set m to 0, so the
                            ' 5 at position 3 is written as 零, its capital form and 佰; the
                            ' trailing zeros add nothing before 圆.
                            If m = 0 Then
                                m = 1
                                要转换的字符串 = 要转换的字符串 & "零" & 转换大写数字(strGrp)
                            Else
                                要转换的字符串 = 要转换的字符串 & 转换大写数字(strGrp)
                            End If
                        Else
                            m = 0
                        End If
                    End If
                    ' Position 13 adds 万 without checking the digit, and closes the 亿 group too
                    ' when positions 12 to 9 are zero.
                    If intGrpLen - p + 1 = 13 Then
                        要转换的字符串 = 要转换的字符串 & "万"
                        If Val(Right(Left(CStr(i), intGrpLen - 11), 1)) = 0 And Val(Right(Left(CStr(i), intGrpLen - 10), 1)) = 0 And Val(Right(Left(CStr(i), intGrpLen - 9), 1)) = 0 And Val(Right(Left(CStr(i), intGrpLen - 8), 1)) = 0 Then
                            要转换的字符串 = 要转换的字符串 & "亿"
                        End If
                    End If
                    ' Each higher unit in the 亿 group checks the lower digits of that group, here
                    ' positions 11 to 9, and appends 亿 itself when they are all zero, because
                    ' position 9 adds 亿 only for a nonzero digit.
                    If intGrpLen - p + 1 = 12 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "仟"
                        If Val(Right(Left(CStr(i), intGrpLen - 10), 1)) = 0 And Val(Right(Left(CStr(i), intGrpLen - 9), 1)) = 0 And Val(Right(Left(CStr(i), intGrpLen - 8), 1)) = 0 Then
                            要转换的字符串 = 要转换的字符串 & "亿"
                        End If
                    End If
                    If intGrpLen - p + 1 = 11 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "佰"
                        If Val(Right(Left(CStr(i), intGrpLen - 9), 1)) = 0 And Val(Right(Left(CStr(i), intGrpLen - 8), 1)) = 0 Then
                            要转换的字符串 = 要转换的字符串 & "亿"
                        End If
                    End If
                    If intGrpLen - p + 1 = 10 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "拾"
                        If Val(Right(Left(CStr(i), intGrpLen - 8), 1)) = 0 Then
                            要转换的字符串 = 要转换的字符串 & "亿"
                        End If
                    End If
                    If intGrpLen - p + 1 = 9 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "亿"
                    End If
                    ' The 万 group follows the same scheme, with positions 8 to 6 appending 万 when
                    ' the digits down to position 5 are zero.
                    If intGrpLen - p + 1 = 8 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "仟"
                        If Val(Right(Left(CStr(i), intGrpLen - 6), 1)) = 0 And Val(Right(Left(CStr(i), intGrpLen - 5), 1)) = 0 And Val(Right(Left(CStr(i), intGrpLen - 4), 1)) = 0 Then
                            要转换的字符串 = 要转换的字符串 & "万"
                        End If
                    End If
                    If intGrpLen - p + 1 = 7 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "佰"
                        If Val(Right(Left(CStr(i), intGrpLen - 5), 1)) = 0 And Val(Right(Left(CStr(i), intGrpLen - 4), 1)) = 0 Then
                            要转换的字符串 = 要转换的字符串 & "万"
                        End If
                    End If
                    If intGrpLen - p + 1 = 6 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "拾"
                        If Val(Right(Left(CStr(i), intGrpLen - 4), 1)) = 0 Then
                            要转换的字符串 = 要转换的字符串 & "万"
                        End If
                    End If
                    If intGrpLen - p + 1 = 5 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "万"
                    End If
                    If intGrpLen - p + 1 = 4 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "仟"
                    End If
                    If intGrpLen - p + 1 = 3 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "佰"
                    End If
                    If intGrpLen - p + 1 = 2 And Val(strGrp) <> 0 Then
                        要转换的字符串 = 要转换的字符串 & "拾"
                    End If
                Next
                If Int(i) <> 0 Then
                    要转换的字符串 = 要转换的字符串 & "圆"
                End If
                ' A fraction is present only if the rounded cents are nonzero.
                If InStr(CStr(i), ".") > 0 Then
                    For r = InStr(CStr(i), ".") + 1 To k
                        strGrp = Right(Left(CStr(i), r), 1)
                        ' Digits whose capital form is 零 are skipped, so 0.05 yields only the five
                        ' and 分.
                        If 转换大写数字(strGrp) <> "零" Then
                            要转换的字符串 = 要转换的字符串 & 转换大写数字(strGrp)
                        End If
                        ' The first decimal place gets 角 when it is nonzero. The second place
                        ' exists only when it is nonzero, since trailing zeros were dropped, and
                        ' it always gets 分.
                        If r = InStr(CStr(i), ".") + 1 Then
                            If 转换大写数字(strGrp) <> "零" Then
                                要转换的字符串 = 要转换的字符串 & "角"
                            End If
                        ElseIf r = InStr(CStr(i), ".") + 2 Then
                            ' A leading 零 is removed before 分 is appended.
                            If Left(要转换的字符串, 1) = "零" Then
                                要转换的字符串 = Mid(要转换的字符串, 2, Len(要转换的字符串)) & "分"
                            Else
                                要转换的字符串 = 要转换的字符串 & "分"
                            End If
                        End If
                    Next
                End If
                ' A result that is only 元 or only 负 is replaced with 零.
                If 要转换的字符串 = "元" Or 要转换的字符串 = "负" Then
                    要转换的字符串 = "零"
                End If
            Catch ex As Exception
            End Try
            Return 要转换的字符串
        End Function
    End Class

End Class
End Namespace

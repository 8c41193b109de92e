' Turns an amount written in Chinese capital numerals (for example 壹佰贰拾叁元肆角) into a Decimal. It
' cleans the text, then reads it from right to left. Flags remember the most recent unit
' character, and each digit is scaled by them. A private helper maps single digit and sign strings
' to the capital characters.
Namespace ZENRILIN

Partial Public Class 解析转换

    ''' <summary>
    ''' 金额转换
    ''' </summary>
    Partial Public Class 金额转换

        ''' <summary>
        ''' Returns the capital form of "0" to "9", ".", "-" or "10", and an empty string for any
        ''' other text; an argument that is not a String makes DirectCast throw
        ''' InvalidCastException.
        ''' </summary>
        Private Shared Function 转换大写数字(b As Object) As String
            Dim i As String = ""
            Select Case DirectCast(b, String)
                Case "."
                    i = "点"
                Case "-"
                    i = "负"
                Case "0"
                    i = "零"
                Case "1"
                    i = "壹"
                Case "2"
                    i = "贰"
                Case "3"
                    i = "叁"
                Case "4"
                    i = "肆"
                Case "5"
                    i = "伍"
                Case "6"
                    i = "陆"
                Case "7"
                    i = "柒"
                Case "8"
                    i = "捌"
                Case "9"
                    i = "玖"
                Case "10"
                    i = "拾"
            End Select
            Return i
        End Function

        ''' <summary>
        ''' 人民币大写转数字金额
        ''' </summary>
        Public Shared Function 人民币大写转数字金额(ByVal 大写字串 As String) As Decimal
            ' Money adds up in Double, and the total is converted to Decimal only at the return.
            Dim BillingArray() As Char, 当前索引 As Integer, Money As Double
            Dim 单位是亿 As Boolean, 最后单位是分 As Boolean, 最后单位是角 As Boolean, 单位是拾 As Boolean
            Dim 单位是佰 As Boolean, 单位是仟 As Boolean, 单位是万 As Boolean
            Dim 当前值 As Double
            If String.IsNullOrEmpty(大写字串) Then
                ' Decimal.MinValue is returned for null or empty input instead of zero or an
                ' exception.
                Return Decimal.MinValue
            End If
            ' A leading 负 makes the amount negative, and a leading 拾 (written without 壹) is one ten.
            Dim 负数 As Boolean = 大写字串.StartsWith("负")
            If 负数 Then 大写字串 = 大写字串.Substring(1)
            If 大写字串.StartsWith("拾") Then 大写字串 = "壹" & 大写字串
            ' 零 is dropped because a zero digit adds nothing. 元, 圆, 正, 整 and 人民币 carry no value.
            BillingArray = 大写字串.Replace("零", "").Replace("元", "").Replace("圆", "").Replace("正", "").Replace("整", "").Replace("人民币", "").ToCharArray()
            Money = 0
            单位是万 = False
            单位是亿 = False
            最后单位是分 = False
            最后单位是角 = False
            单位是拾 = False
            单位是佰 = False
            单位是仟 = False
            ' Reading from the right means each digit's unit has already set its flag by the time
            ' the digit is reached. Trace 壹佰贰拾叁肆角: 角 then 肆 gives 0.4, 叁 gives 3, 拾 then 贰 gives
            ' 20, and 佰 then 壹 gives 100, for 123.4 in total.
            For 当前索引 = BillingArray.Length - 1 To 0 Step -1
                ' A larger unit clears the flags of smaller ones, but 万 and 亿 stay set and
                ' multiply later digits. In 壹拾万, 万 and then 拾 are set, so 壹 gives 1 × 10 × 10000 =
                ' 100000. 亿 clears 万.
                If BillingArray(当前索引) = "分" Then
                    最后单位是分 = True
                ElseIf BillingArray(当前索引) = "角" Then
                    最后单位是角 = True
                    最后单位是分 = False
                ElseIf BillingArray(当前索引) = "拾" Then
                    最后单位是分 = False
                    最后单位是角 = False
                    单位是拾 = True
                ElseIf BillingArray(当前索引) = "佰" Then
                    单位是佰 = True
                    最后单位是分 = False
                    最后单位是角 = False
                    单位是拾 = False
                ElseIf BillingArray(当前索引) = "仟" Then
                    单位是仟 = True
                    最后单位是分 = False
                    最后单位是角 = False
                    单位是拾 = False
                    单位是佰 = False
                ElseIf BillingArray(当前索引) = "万" Then
                    单位是万 = True
                    最后单位是分 = False
                    最后单位是角 = False
                    单位是拾 = False
                    单位是佰 = False
                    单位是仟 = False
                ElseIf BillingArray(当前索引) = "亿" Then
                    单位是亿 = True
                    单位是万 = False
                    最后单位是分 = False
                    最后单位是角 = False
                    单位是拾 = False
                    单位是佰 = False
                    单位是仟 = False
                Else
                    ' 壹 to 玖 (the digits 转换大写数字 writes) become 1 to 9; Char.GetNumericValue gives -1 for them.
                    If "壹贰叁肆伍陆柒捌玖".Contains(BillingArray(当前索引)) Then BillingArray(当前索引) = CStr("壹贰叁肆伍陆柒捌玖".IndexOf(BillingArray(当前索引)) + 1)
                    ' The 分 and 角 flags are cleared after one digit. The 拾, 佰 and 仟 flags stay set
                    ' until a larger unit replaces them.
                    If 最后单位是分 Then
                        当前值 = Char.GetNumericValue(BillingArray(当前索引)) * 0.01
                        最后单位是分 = False
                    ElseIf 最后单位是角 Then
                        当前值 = Char.GetNumericValue(BillingArray(当前索引)) * 0.1
                        最后单位是角 = False
                    ElseIf 单位是拾 Then
                        当前值 = Char.GetNumericValue(BillingArray(当前索引)) * 10
                    ElseIf 单位是佰 Then
                        当前值 = Char.GetNumericValue(BillingArray(当前索引)) * 100
                    ElseIf 单位是仟 Then
                        当前值 = Char.GetNumericValue(BillingArray(当前索引)) * 1000
                    Else
                        当前值 = Char.GetNumericValue(BillingArray(当前索引))
                    End If
                    ' 亿 and 万 scale on top of any 拾, 佰 or 仟 factor already applied, so 叁仟万 gives 3
                    ' × 1000 × 10000.
                    If 单位是亿 Then
                        当前值 *= 100000000.0
                    ElseIf 单位是万 Then
                        当前值 *= 10000.0
                    End If
                    Money += 当前值
                End If
            Next
            ' The Double is formatted as a string and then parsed by CDec, so the Decimal holds
            ' the digits that formatting prints.
            Return CDec(If(负数, -Money, Money).ToString())
        End Function
    End Class
End Class
End Namespace

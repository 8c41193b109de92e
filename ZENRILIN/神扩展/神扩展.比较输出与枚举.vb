' Extension methods for comparing numbers, reading the tail of a collection, comparing byte
' arrays, writing values as text, turning integers into zero-padded binary strings and looking up
' enum values. 输出 is the main output path: it formats a prefix and the value into one string and
' passes it to 核心.输出文字. 输出到控制台 forwards to 输出, while both 输出多个 overloads join their items and call
' 核心.输出文字 directly. 与此最接近的值 picks a lookup by sort order. The ascending lookup collects the enum's
' values, sorts them, and parses the chosen number back into the enum type.
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "比较"

    ''' <summary>
    ''' 运算符:大于或等于
    ''' </summary>
    <Extension> Public Function 大于或等于(ByVal x As Decimal, ByVal y As Decimal) As Boolean
        Return x >= y
    End Function

    ''' <summary>
    ''' 运算符:大于或等于
    ''' </summary>
    <Extension> Public Function 大于或等于(ByVal x As Double, ByVal y As Double) As Boolean
        ' With Double or Single operands, any comparison involving NaN is False. So 大于或等于 and 小于
        ' can both be False for the same pair; neither is simply the negation of the other.
        Return x >= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As Short, ByVal y As Short) As Boolean
        ' The receiver is always the left operand, so a.小于或等于(b) means a <= b.
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As Long, ByVal y As Long) As Boolean
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As UShort, ByVal y As UShort) As Boolean
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As UInteger, ByVal y As UInteger) As Boolean
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As ULong, ByVal y As ULong) As Boolean
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As Byte, ByVal y As Byte) As Boolean
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As Single, ByVal y As Single) As Boolean
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As Decimal, ByVal y As Decimal) As Boolean
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于或等于
    ''' </summary>
    <Extension> Public Function 小于或等于(ByVal x As Double, ByVal y As Double) As Boolean
        Return x <= y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As Short, ByVal y As Short) As Boolean
        Return x < y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return x < y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As Long, ByVal y As Long) As Boolean
        Return x < y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As UShort, ByVal y As UShort) As Boolean
        Return x < y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As UInteger, ByVal y As UInteger) As Boolean
        Return x < y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As ULong, ByVal y As ULong) As Boolean
        Return x < y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As Byte, ByVal y As Byte) As Boolean
        Return x < y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As Single, ByVal y As Single) As Boolean
        Return x < y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As Decimal, ByVal y As Decimal) As Boolean
        Return x < y
    End Function

    ''' <summary>
    ''' 运算符:小于
    ''' </summary>
    <Extension> Public Function 小于(ByVal x As Double, ByVal y As Double) As Boolean
        Return x < y
    End Function

#End Region

#Region "字节组"

    ''' <summary>
    ''' 字节组:从尾部提取指定数量的字节（返回 List(Of T)）
    ''' </summary>
    <Extension> Public Function 从尾部提取(Of T)(ByVal C As ICollection(Of T), ByVal 提取数量 As Integer, Optional 提取后再从尾部去掉指定数量的字节 As Integer = 0) As List(Of T)
        ' The result is a new list and C is left unchanged.
        Dim 返回结果 As New List(Of T)

        '获取起始位置
        Dim 开始位置 As Integer = C.Count - 提取数量
        '循环收到c
        For i As Integer = 开始位置 To C.Count - 提取后再从尾部去掉指定数量的字节 - 1
            返回结果.Add(C(i))
        Next

        Return 返回结果
    End Function

    ''' <summary>
    ''' 字节组:是否相等于
    ''' </summary>
    ''' <param name="Bts1"></param>
    ''' <param name="Bts2"></param>
    ''' <returns></returns>
    <Extension> Public Function 相等于(ByVal Bts1() As Byte, ByVal Bts2() As Byte) As Boolean

        Dim 返回结果 As Boolean
        ' A Nothing on either side gives False, even when both arrays are Nothing.
        If Bts1 Is Nothing OrElse Bts2 Is Nothing Then
            Return False
        End If
        ' A length mismatch decides the result without looking at any bytes.
        If Not Bts1.Length = Bts2.Length Then
            返回结果 = False
        Else
            Dim Points As Integer = Bts1.Length - 1
            ' Two empty arrays skip the loop (0 To -1) and count as equal.
            For I As Integer = 0 To Points
                If Not Bts1(I) = Bts2(I) Then
                    返回结果 = False
                    ' The first differing byte ends the comparison at once.
                    Return 返回结果
                End If
            Next
            返回结果 = True
        End If
        Return 返回结果
    End Function
#End Region

#Region "输出"

    ''' <summary>
    ''' 输出
    ''' </summary>
    ''' <param name="S">输出内容</param>
    ''' <param name="前缀">前缀</param>
    ''' <param name="分割符">当输出内容是List或数组时，列表项的相隔符</param>
    <Extension> Public Sub 输出(ByVal S As Object, Optional ByVal 前缀 As String = "", Optional 分割符 As String = vbCrLf, Optional 判断条件 As Func(Of Boolean) = Nothing)

        ' With no condition delegate the value is always written. Otherwise it is written only
        ' when the delegate returns True.
        If 判断条件 Is Nothing OrElse 判断条件() = True Then

            ' For Nothing, only the prefix is written, without the format string.
            If S Is Nothing Then
                核心.输出文字(前缀)
                Exit Sub
            End If


            ' Every branch inside the Try ends with Exit Sub. The write after End Try therefore
            ' runs only when something in the Try throws; that exception is swallowed.
            Try
                Dim 类型 As Type = S.GetType
                Dim 类型名称 As String

                ' Strings are caught before the generic or array tests, so they go out whole and
                ' are never split into characters.
                If TypeOf S Is String Then
                    核心.输出文字(String.Format(JoinWith加密(2362, HiddenTable), 前缀, S))
                    Exit Sub
                End If

                ' Plain values that are neither generic nor arrays are written through CStr with
                ' the prefix.
                If Not 类型.IsGenericType AndAlso Not 类型.IsArray Then
                    核心.输出文字(String.Format(JoinWith加密(2362, HiddenTable), 前缀, CStr(S)))
                    Exit Sub
                End If

                类型名称 = (类型.ToString)

                ' The runtime type name is tested against two strings from HiddenTable, and the
                ' result picks which count property is read by name.
                If 类型名称.Contains(JoinWith加密(7006, HiddenTable)) AndAlso Not 类型名称.Contains(JoinWith加密(8474, HiddenTable)) Then

                    Dim OthList As New List(Of String)

                    ' The count is read late-bound through CallByName and reduced by 1 to give the
                    ' last index. S(i) is then a late-bound index on Object, and each item becomes
                    ' a String as it is added.
                    Dim ItNum As Integer = CInt(CallByName(S, JoinWith加密(8482, HiddenTable), CallType.Get) - 1)
                    For i As Integer = 0 To ItNum
                        OthList.Add((S(i)))
                    Next
                    核心.输出文字(String.Format(JoinWith加密(2362, HiddenTable), 前缀, Join(OthList.ToArray, 分割符)))

                    Exit Sub

                ElseIf 类型名称.Contains(JoinWith加密(8474, HiddenTable)) Then
                    Dim ItList As New List(Of String)
                    ' Same loop as the branch above, but the count comes from a different property
                    ' name taken from HiddenTable.
                    Dim ItNum As Integer = CInt(CallByName(S, JoinWith加密(8496, HiddenTable), CallType.Get) - 1)
                    For i As Integer = 0 To ItNum
                        ItList.Add((S(i)))
                    Next
                    核心.输出文字(String.Format(JoinWith加密(2362, HiddenTable), 前缀, Join(ItList.ToArray, 分割符)))
                    Exit Sub
                Else
                    核心.输出文字(String.Format(JoinWith加密(2362, HiddenTable), 前缀, CStr(S)))
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            核心.输出文字(String.Format(JoinWith加密(2362, HiddenTable), 前缀, CStr(S)))

        End If

    End Sub

    ''' <summary>
    ''' 输出多个
    ''' </summary>
    ''' <param name="分割符">列表项的相隔符</param>
    ''' <param name="输出内容">输出内容</param>
    <Extension> Public Sub 输出多个(ByVal 分割符 As String, ByVal ParamArray 输出内容() As Object)

        ' IsNothing catches a caller passing Nothing explicitly for the ParamArray. Calling with
        ' no arguments gives an empty array instead.
        If IsNothing(输出内容) Then
            Exit Sub
        End If

        ' Each Object item becomes a String when added to the list. The joined text is then
        ' written once, not item by item.
        Dim RList As New List(Of String)
        For I As Integer = 0 To 输出内容.Length - 1
            RList.Add(输出内容(I))
        Next

        核心.输出文字(RList.合并成字符串(分割符))

    End Sub

    ''' <summary>
    ''' 输出多个
    ''' </summary>
    ''' <param name="输出内容">输出内容</param>
    Public Sub 输出多个(ByVal ParamArray 输出内容() As Object)

        ' This overload is not an extension, so the separator is fixed at vbCrLf. The extension
        ' overload takes its separator as the receiver, as in "、".输出多个(a, b).
        If IsNothing(输出内容) Then
            Exit Sub
        End If

        Dim RList As New List(Of String)
        For I As Integer = 0 To 输出内容.Length - 1
            RList.Add(输出内容(I))
        Next

        核心.输出文字(RList.合并成字符串(vbCrLf))


    End Sub

    ''' <summary>
    ''' 输出到控制台
    ''' </summary>
    ''' <param name="S">输出内容</param>
    ''' <param name="前缀">前缀</param>
    ''' <param name="分割符">当输出内容是List或数组时，列表项的相隔符</param>
    <Extension> Public Sub 输出到控制台(ByVal S As Object, Optional ByVal 前缀 As String = "", Optional 分割符 As String = vbCrLf, Optional 判断条件 As Func(Of Boolean) = Nothing)
        输出(S, 前缀, 分割符, 判断条件)
    End Sub

#End Region

#Region "二进制"

    ''' <summary>
    ''' 转二进制
    ''' </summary>
    ''' <param name="Bt">需要转换的字节</param>
    ''' <param name="补足指定长度">长度不足指定长度这补充“0”</param>
    <Extension> Public Function 转二进制(ByVal Bt As Byte, Optional ByVal 补足指定长度 As Integer = 8) As String
        ' Example: 5 gives "101", padded to "00000101". PadLeft never truncates, so a 补足指定长度
        ' smaller than the digit count leaves the string as it is.
        Return Convert.ToString(Bt, 2).PadLeft(补足指定长度, "0"c)
    End Function

    ''' <summary>
    ''' 转二进制
    ''' </summary>
    ''' <param name="Bt">需要转换的字节</param>
    ''' <param name="补足指定长度">长度不足指定长度这补充“0”</param>
    <Extension> Public Function 转二进制(ByVal Bt As ULong, Optional ByVal 补足指定长度 As Integer = 8) As String
        ' The bits are reinterpreted as Long so the full unsigned range converts.
        Return Convert.ToString(BitConverter.ToInt64(BitConverter.GetBytes(Bt), 0), 2).PadLeft(补足指定长度, "0"c)
    End Function

    ''' <summary>
    ''' 转二进制
    ''' </summary>
    ''' <param name="Bt">需要转换的字节</param>
    ''' <param name="补足指定长度">长度不足指定长度这补充“0”</param>
    <Extension> Public Function 转二进制(ByVal Bt As SByte, Optional ByVal 补足指定长度 As Integer = 8) As String
        ' Convert.ToString has no SByte overload, so the value widens to Short. A negative SByte
        ' therefore gives 16 two's complement digits, not 8.
        Return Convert.ToString(Bt, 2).PadLeft(补足指定长度, "0"c)
    End Function

    ''' <summary>
    ''' 转二进制
    ''' </summary>
    ''' <param name="Bt">需要转换的字节</param>
    ''' <param name="补足指定长度">长度不足指定长度这补充“0”</param>
    <Extension> Public Function 转二进制(ByVal Bt As Long, Optional ByVal 补足指定长度 As Integer = 8) As String
        ' The full Long range converts; negative values give the 64-digit two's complement form.
        Return Convert.ToString(Bt, 2).PadLeft(补足指定长度, "0"c)
    End Function

    ''' <summary>
    ''' 转二进制
    ''' </summary>
    ''' <param name="Bt">需要转换的字节</param>
    ''' <param name="补足指定长度">长度不足指定长度这补充“0”</param>
    <Extension> Public Function 转二进制(ByVal Bt As Short, Optional ByVal 补足指定长度 As Integer = 8) As String
        ' Negative Short values give 16 two's complement digits, which is longer than the default
        ' padding of 8.
        Return Convert.ToString(Bt, 2).PadLeft(补足指定长度, "0"c)
    End Function

    ''' <summary>
    ''' 转二进制
    ''' </summary>
    ''' <param name="Bt">需要转换的字节</param>
    ''' <param name="补足指定长度">长度不足指定长度这补充“0”</param>
    <Extension> Public Function 转二进制(ByVal Bt As UShort, Optional ByVal 补足指定长度 As Integer = 8) As String
        ' UShort widens to Integer. Values are never negative, so only the significant digits are
        ' produced before padding.
        Return Convert.ToString(Bt, 2).PadLeft(补足指定长度, "0"c)
    End Function
    ''' <summary>
    ''' 转二进制
    ''' </summary>
    ''' <returns></returns>
    <Extension> Public Function 转二进制(ByVal Bt As Integer, Optional ByVal 补足指定长度 As Integer = 16) As String
        ' Negative Integer values give 32 digits. Positive values above 65535 also go past the
        ' default padding of 16.
        Return Convert.ToString(Bt, 2).PadLeft(补足指定长度, "0"c)
    End Function

    ''' <summary>
    ''' 转二进制
    ''' </summary>
    ''' <param name="Bt">需要转换的字节</param>
    ''' <param name="补足指定长度">长度不足指定长度这补充“0”</param>
    <Extension> Public Function 转二进制(ByVal Bt As UInteger, Optional ByVal 补足指定长度 As Integer = 16) As String
        ' UInteger widens to Long, so the full unsigned range prints without sign bits, up to 32
        ' digits.
        Return Convert.ToString(Bt, 2).PadLeft(补足指定长度, "0"c)
    End Function

    ''' <summary>
    ''' 转二进制
    ''' </summary>
    ''' <param name="Bt">需要转换的字节组</param>
    ''' <param name="补足指定长度">长度不足指定长度这补充“0”</param>
    <Extension> Public Function 转二进制(ByVal Bt() As Byte, Optional ByVal 补足指定长度 As Integer = 16) As String
        ' Only the first four bytes are read, in the machine's byte order
        ' (BitConverter.IsLittleEndian). Fewer than four bytes makes BitConverter throw. Example
        ' on little-endian: {1,0,0,0} gives 1, shown as "0000000000000001".
        Return 转二进制(BitConverter.ToInt32(Bt, 0), 补足指定长度)
    End Function


#End Region

#Region "枚举"

    ''' <summary>
    ''' 获取指定枚举的所有名称
    ''' </summary>
    <Extension> Public Function 获取所有名称(ByVal em As [Enum]) As String()
        Dim Result() As String
        ' em supplies only its type, so any value of the enum returns the same names.
        Result = [Enum].GetNames(em.GetType)
        Return Result
    End Function

    ''' <summary>
    ''' 从名称或值转换
    ''' </summary>
    ''' <param name="em">枚举</param>
    ''' <param name="名称或值">需要设置的名称或值</param>
    <Extension> Public Function 从名称或值转换(ByVal em As [Enum], ByVal 名称或值 As String) As [Enum]
        Dim Result As [Enum]
        ' Enum.Parse accepts a member name or a numeric string and throws for a name it cannot
        ' match. The result is a new value; em itself is not changed.
        Result = [Enum].Parse(em.GetType, 名称或值)
        Return Result
    End Function


    ''' <summary>
    ''' 与此最接近的值
    ''' </summary>
    <Extension> Public Function 与此最接近的值(ByVal Em As [Enum], 参考值 As Integer, Optional 排序 As 排序顺序 = 神扩展.排序顺序.升序) As [Enum]

        ' Any order other than 升序 goes to the descending lookup. Only the ascending case is
        ' handled here.
        If 排序 <> 排序顺序.升序 Then
            Return FindNearestEnumValueDescending(Em, 参考值)
        End If
        Return FindNearestEnumValue(Em, 参考值)
    End Function


    Private Function FindNearestEnumValue(ByVal EmType As [Enum], ByVal Value As Integer) As [Enum]

        '数组化并完成从小到大排列
        Dim EmAry As Array = [Enum].GetValues(EmType.GetType)
        ' The values are collected as Integer. The scan below relies on this list being in
        ' ascending order after 排序.
        Dim ValueAry As New List(Of Integer)
        遍历(Of Object)(EmAry, Sub(E) ValueAry.Add(E))
        ValueAry = 排序(ValueAry, Function(V) V, 排序顺序.升序)

        '检索最接近的键值
        Dim TargetValue As Integer = 0
        Dim Found As Boolean = False
        ' Example enum values {0, 5, 10} are used below. A reference value of -3 is at or below 0,
        ' so the minimum, 0, is returned.
        Dim MinValue As Integer = 最小值(ValueAry)

        '不大于最小键值时，返回最小键值
        If Value <= MinValue Then
            ' Values at or under the smallest member return the smallest member. This runs before
            ' the equality search.
            Return [Enum].Parse(EmType.GetType, MinValue.ToString)
        End If

        '查找相等的键值
        For I As Integer = 0 To ValueAry.Count - 1
            ' An exact match wins. Example: 5 returns 5.
            If Value = ValueAry(I) Then
                TargetValue = ValueAry(I)
                Found = True
                Exit For
            End If
        Next

        ' Example: for 7 the pair (0, 5) fails, because 7 > 5. The pair (5, 10) matches, so 5 is
        ' returned: a value between two members takes the lower one.
        If Not Found Then
            '介于两个键值之间时，取较小的键值
            TargetValue = ValueAry(ValueAry.Count - 1)
            ' When no adjacent pair brackets the value, for example 12, TargetValue keeps the
            ' largest member, 10.
            For I As Integer = 0 To ValueAry.Count - 2
                If Value >= ValueAry(I) Then
                    If Value <= ValueAry(I + 1) Then
                        TargetValue = ValueAry(I)
                        Exit For
                    End If
                End If
            Next
        End If

        '完成后获取键名并且类型转换
        Return [Enum].Parse(EmType.GetType, TargetValue.ToString)

    End Function
#End Region

End Module
End Namespace

' String and existence helpers, all written as stateless extension methods. The prefix and suffix
' tests compare strings, with optional case folding, or compare collections element by element.
' Other helpers append or prepend text, split text into lines, convert width and Chinese script
' through StrConv, repeat a string, do a Base64 round trip, pad, and remove substrings. The last
' group tests for Nothing, DBNull and emptiness. The repetition helpers join their pieces with
' 合并成字符串 using an empty separator, and no other call order or shared state is involved.
Imports System.Runtime.CompilerServices
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    ''' <summary>
    ''' With case folding on, both strings are lowercased under the current culture before EndsWith
    ''' is called. A Nothing S gives False instead of throwing.
    ''' </summary>
    <Extension> Public Function 以此结尾(ByVal S As String, ByVal 结尾字符 As String, Optional 忽略大小写 As Boolean = True) As Boolean
        If S IsNot Nothing Then If 忽略大小写 Then Return S.ToLower.EndsWith(结尾字符.ToLower) Else Return S.EndsWith(结尾字符) Else Return False
    End Function
    <Extension> Public Function 以此开头(ByVal S As String, ByVal 开头字符 As String, Optional 忽略大小写 As Boolean = True) As Boolean
        If S IsNot Nothing Then If Not 忽略大小写 Then Return S.StartsWith(开头字符) Else Return S.ToLower.StartsWith(开头字符.ToLower) Else Return False
    End Function
    ''' <summary>
    ''' Element i of Ic is compared with element i of the array using Equals, after a length guard.
    ''' Example: Ic {1,2,3} with {1,2} gives True, and an empty array always gives True.
    ''' </summary>
    <Extension> Public Function 以此开头(Of T)(ByVal [Ic] As ICollection(Of T), ByVal 比较的元素() As T) As Boolean
        If 比较的元素.Length > Ic.Count Then Return False
        For i As Integer = 0 To 比较的元素.Count - 1
            If [Ic].ElementAtOrDefault(i).Equals(比较的元素(i)) Then Continue For Else Return False
        Next
        Return True
    End Function
    <Extension> Public Function 以此开头(Of T)(ByVal [Ic] As ICollection(Of T), ByVal 比较的元素 As List(Of T)) As Boolean
        If 比较的元素.Count > Ic.Count Then Return False
        For i As Integer = 0 To 比较的元素.Count - 1
            If [Ic].ElementAtOrDefault(i).Equals(比较的元素(i)) Then Continue For Else Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Offsets are shifted so the array lines up with the collection's tail. Example: Ic {1,2,3,4}
    ''' with {3,4} checks positions 4-2+0=2 and 4-2+1=3.
    ''' </summary>
    <Extension> Public Function 以此结尾(Of T)(ByVal [Ic] As ICollection(Of T), ByVal 比较的元素() As T) As Boolean
        If 比较的元素.Length > Ic.Count Then Return False
        For i As Integer = 0 To 比较的元素.Count - 1
            If [Ic].ElementAtOrDefault([Ic].Count - 比较的元素.Count + i).Equals(比较的元素(i)) Then Continue For Else Return False
        Next
        Return True
    End Function
    <Extension> Public Function 以此结尾(Of T)(ByVal [Ic] As ICollection(Of T), ByVal 比较的元素 As List(Of T)) As Boolean
        If 比较的元素.Count > Ic.Count Then Return False
        For i As Integer = 0 To 比较的元素.Count - 1
            If [Ic].ElementAtOrDefault([Ic].Count - 比较的元素.Count + i).Equals(比较的元素(i)) Then Continue For Else Return False
        Next
        Return True
    End Function
    <Extension> Public Function ASCII编码(ByVal C As Char) As Integer
        Return AscW(C)
    End Function
    <Extension> Public Function 追加(ByVal S As String, ByVal 追加内容 As String, Optional 追加到下一行 As Boolean = False) As String
        ' In VB, & treats Nothing as empty, so a Nothing S yields just the optional newline plus
        ' 追加内容. Example: "a".追加("b", True) gives "a" & vbCrLf & "b".
        Return vbNullString & S & If(追加到下一行, vbNewLine, "") & 追加内容
    End Function
    <Extension> Public Function 所有行(ByVal S As String, Optional 去除空行 As Boolean = True, Optional 去除首尾空格 As Boolean = True) As String()
        If S IsNot Nothing Then
            ' CRLF is collapsed to LF before splitting on LF, so Windows line endings leave no
            ' trailing CR in each line. A lone CR is not treated as a break.
            Dim Sr As String = S.Replace(vbNewLine, vbLf)
            Dim NewString As New List(Of String)
            Dim Ss() As String = Sr.Split(vbLf)
            For I As Integer = 0 To Ss.Length - 1
                ' When 去除空行 is set, lines that are empty or only whitespace are dropped here, before any trimming.
                If 去除空行 AndAlso Ss(I).Trim = String.Empty Then Continue For
                Dim V As String = Ss(I)
                If 去除首尾空格 Then V = V.Trim
                If 去除空行 AndAlso V = String.Empty Then
                    Continue For
                End If
                NewString.Add(V)
            Next
            Return NewString.ToArray
        Else
            ' Nothing input returns Nothing, not an empty array.
            Return Nothing
        End If
    End Function
    <Extension> Public Function 前面插入(ByVal S As String, ByVal 插入内容 As String, Optional 追加换行符 As Boolean = False) As String
        Return vbNullString & 插入内容 & If(追加换行符, vbNewLine, "") & S
    End Function
    <Extension> Public Function 追加(ByVal S As String, ByVal 当此条件符合时才追加 As Boolean, ByVal 追加内容 As String, Optional 追加到下一行 As Boolean = False) As String
        ' When the condition is False, S is returned as is, even if it is Nothing.
        If 当此条件符合时才追加 Then Return vbNullString & S & If(追加到下一行, vbNewLine, "") & 追加内容 Else Return S
    End Function
    <Extension> Public Function 前面插入(ByVal S As String, ByVal 当此条件符合时才插入 As Boolean, ByVal 插入内容 As String, Optional 追加换行符 As Boolean = False) As String
        If 当此条件符合时才插入 Then Return vbNullString & 插入内容 & If(追加换行符, vbNewLine, "") & S Else Return S
    End Function
    <Extension> Public Function 转为半角标点符号(ByVal S As String) As String
        ' Narrow turns every full-width character into half-width, not only punctuation; Wide does
        ' the reverse.
        Return StrConv(S, VbStrConv.Narrow)
    End Function
    <Extension> Public Function 转为简体中文(ByVal S As String) As String
        Return StrConv(S, VbStrConv.SimplifiedChinese)
    End Function
    <Extension> Public Function 转为繁体中文(ByVal S As String) As String
        Return StrConv(S, VbStrConv.TraditionalChinese)
    End Function
    <Extension> Public Function 转为全角标点符号(ByVal S As String) As String
        Return StrConv(S, VbStrConv.Wide)
    End Function
    ''' <summary>
    ''' Example: ("ab", 3) builds {"ab","ab","ab"} and joins them into "ababab".
    ''' </summary>
    <Extension> Public Function 由连续字符组成的字符串(ByVal 字符 As String, ByVal 连续个数 As UInt32) As String
        If 连续个数 = 0 Then Return ""
        Dim NL As New List(Of String)
        For Index As Integer = 0 To 连续个数 - 1
            NL.Add(字符)
        Next
        Return 合并成字符串(Of String)(NL, "")
    End Function
    <Extension> Public Function 由连续字符组成(ByVal S As String, ByVal 字符 As String, ByVal 连续个数 As UInt32) As String
        ' Unlike 由连续字符组成的字符串, a zero count returns S itself. Example: "x".由连续字符组成("-", 2) gives
        ' "x--".
        If 连续个数 = 0 Then Return S
        Dim NL As New List(Of String)
        For Index As Integer = 0 To 连续个数 - 1
            NL.Add(字符)
        Next
        Return S & 合并成字符串(Of String)(NL, "")
    End Function
    ''' <summary>
    ''' Decoding must use the same encoding, or the bytes come back as different text.
    ''' </summary>
    <Extension> Public Function 转Base64(ByVal S As String, ByVal 编码 As Text.Encoding) As String
        Return Convert.ToBase64String(编码.GetBytes(S))
    End Function
    <Extension> Public Function Base64解码(ByVal Bs64字符串 As String, ByVal 编码 As Text.Encoding) As String
        Return 编码.GetString(Convert.FromBase64String(Bs64字符串))
    End Function
    <Extension> Public Function 左边补齐(ByVal S As String, ByVal 要补齐的单个字符 As Char, ByVal 补齐数量 As UInt32) As String
        ' The count is a total width, not a number of added characters. Example: "7".左边补齐("0"c, 3)
        ' gives "007", and a string already that long comes back unchanged.
        If 补齐数量 = 0 Then Return S
        Return S.PadLeft(补齐数量, 要补齐的单个字符)
    End Function
    <Extension> Public Function 右边补齐(ByVal S As String, ByVal 要补齐的单个字符 As Char, ByVal 补齐数量 As UInt32) As String
        If 补齐数量 = 0 Then Return S
        Return S.PadRight(补齐数量, 要补齐的单个字符)
    End Function
    ''' <summary>
    ''' DBNull is counted as absent only when this overload is chosen, which happens when the
    ''' argument's static type is Object or a value type. Other reference-typed arguments bind to
    ''' the generic overload, which checks only Nothing.
    ''' </summary>
    <Extension> Public Function 不存在(ByVal Obj As Object) As Boolean
        If Obj Is Nothing Then Return True Else Return IsDBNull(Obj)
    End Function
    <Extension> Public Function 不存在(Of T As Class)(ByVal Obj As T) As Boolean
        Return Obj Is Nothing
    End Function
    ''' <summary>
    ''' An empty string counts as existing here.
    ''' </summary>
    <Extension> Public Function 不存在(ByVal Obj As String) As Boolean
        Return Obj Is Nothing
    End Function
    <Extension> Public Function 存在(ByVal Obj As String) As Boolean
        Return Obj IsNot Nothing
    End Function
    <Extension> Public Function 存在(Of T As Class)(ByVal Obj As T) As Boolean
        Return Obj IsNot Nothing
    End Function
    ''' <summary>
    ''' Removals run in argument order, and each one is a single Replace pass. Example:
    ''' "abc".移除("b", "ac") first gives "ac", then "". "aabb".移除("ab") leaves "ab".
    ''' </summary>
    <Extension> Public Function 移除(ByVal S As String, ByVal ParamArray 要移除的字符() As String) As String
        Dim 结果 As String = S
        For Index As Integer = 0 To 要移除的字符.Length - 1
            Dim Arr As String = 要移除的字符(Index)
            结果 = 结果.Replace(Arr, "")
        Next
        Return 结果
    End Function
    <Extension> Public Function 不存在或空白的(ByVal S As String, Optional 包括仅由空格组成 As Boolean = True) As Boolean
        ' Trim strips all whitespace, not only spaces, so tabs and newlines also count as blank
        ' when the flag is set.
        If S Is Nothing Then Return True Else Return If(包括仅由空格组成, S.Trim = String.Empty, S = String.Empty)
    End Function
    <Extension> Public Function 存在且不为空(ByVal S As String, Optional 包括仅由空格组成 As Boolean = True) As Boolean
        ' For the same flag value, the result is always the exact negation of 不存在或空白的.
        If S Is Nothing Then Return False Else Return If(S = String.Empty, False, If(包括仅由空格组成, If(S.Trim = String.Empty, False, True), True))
    End Function
    ''' <summary>
    ''' Nothing and a zero Count both give True, for the VB Collection and for any ICollection
    ''' alike.
    ''' </summary>
    <Extension> Public Function 不存在或零长度(ByVal S As Microsoft.VisualBasic.Collection) As Boolean
        If S Is Nothing Then Return True Else Return If(S.Count = 0, True, False)
    End Function
    <Extension> Public Function 不存在或零长度(ByVal S As ICollection) As Boolean
        If S Is Nothing Then Return True Else Return If(S.Count = 0, True, False)
    End Function
End Module
End Namespace

' Extension helpers that split values into pieces and turn reflected values into text. The three
' 分段 overloads cut a string or a collection into a requested number of equal pieces by integer
' division. The string overload appends leftovers as an extra piece, while the collection
' overloads fold them into the last piece. The two 取字符串值 overloads format a field or property
' value paired in a 键值II with its FieldInfo or PropertyInfo, choosing the format by the member's
' declared type.
Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports ZENRILIN.DORVAZO
Imports ZENRILIN.DS时间计划
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace ZENRILIN.神扩展
Partial Module 神扩展

    ''' <summary>
    ''' 将字符串平均切所段
    ''' </summary>
    ''' <param name="C">字符串</param>
    ''' <param name="段数">最小段数为1</param>
    <Extension()> Function 分段(C As String, 段数 As UInt32) As List(Of String)
        ' A zero count throws here, before the division below could fail.
        If 段数 = 0 Then Throw New Exception("分段时段数不应该为0")
        ' 每段长 is the length divided by 段数, rounded down, so 7 characters in 3 pieces gives 2.
        Dim 每段长 As Integer = C.Count \ If(C.Count Mod 段数 = 0, 段数, 段数) '向下整除单位段长
        Dim R As New List(Of String)
        Dim 索引 As Integer = 0
        For i As Integer = 0 To 段数 - 1
            Dim 取段长 = 每段长
            If 每段长 * i + 每段长 > C.Count Then 取段长 = C.Count - 每段长 * i
            索引 += 取段长
            R.Add(C.Substring(每段长 * i, 取段长))
        Next
        ' Worked example: "abcdefg" in 3 pieces yields "ab", "cd", "ef" and then "g", so the
        ' result can hold 段数+1 strings; a text shorter than 段数 yields 段数 empty strings followed by
        ' the whole text.
        If C.Count - 索引 > 0 Then R.Add(C.Substring(索引)) '如果还有剩余，再加一段，也就是用余数处理
        Return R
    End Function

    ''' <summary>
    ''' T cannot be inferred from the arguments, so callers name it, and an element that cannot be
    ''' cast to T throws.
    ''' </summary>
    <Extension()> Function 分段(Of T)(C As ICollection, 段数 As UInt32) As List(Of List(Of T))
        If 段数 = 0 Then Throw New Exception("分段时段数不应该为0")
        Dim 每段长 As Integer = C.Count \ If(C.Count Mod 段数 = 0, 段数, 段数) '向下整除单位段长
        Dim R As New List(Of List(Of T))
        For i As Integer = 0 To 段数 - 1
            Dim l As New List(Of T)
            For j = 0 To 每段长 - 1
                If i * 每段长 + j >= C.Count Then Exit For '避免过段
                l.Add(CType(C.Cast(Of Object)().ElementAt(i * 每段长 + j), T))
            Next
            '只有最后段才会多出余数 也就是过段
            If i = 段数 - 1 AndAlso i * 每段长 + 每段长 < C.Count Then
                '添加余数
                For j = i * 每段长 + 每段长 To C.Count - 1
                    ' Leftovers join the final piece, so 7 items in 3 pieces gives lists of 2, 2
                    ' and 3.
                    l.Add(CType(C.Cast(Of Object)().ElementAt(j), T))
                Next
            End If
            ' Empty lists are dropped when there are fewer items than pieces: 2 items in 3 pieces
            ' makes 每段长 0, so only the last piece, holding both items, is returned.
            If l.Count = 0 Then
                '必然是取到最后一段了
                Continue For
            Else
                R.Add(l)
            End If
        Next
        Return R
    End Function

    ''' <summary>
    ''' Follows the same splitting and leftover rules as the ICollection overload, reading items by
    ''' position.
    ''' </summary>
    <Extension()> Function 分段(Of T)(C As IEnumerable(Of T), 段数 As UInt32) As List(Of List(Of T))
        If 段数 = 0 Then Throw New Exception("分段时段数不应该为0")
        Dim 每段长 As Integer = C.Count \ If(C.Count Mod 段数 = 0, 段数, 段数) '向下整除单位段长
        Dim R As New List(Of List(Of T))
        For i As Integer = 0 To 段数 - 1
            Dim l As New List(Of T)
            For j = 0 To 每段长 - 1
                If i * 每段长 + j >= C.Count Then Exit For '避免过段
                l.Add(C(i * 每段长 + j))
            Next
            '只有最后段才会多出余数 也就是过段
            If i = 段数 - 1 AndAlso i * 每段长 + 每段长 < C.Count Then
                '添加余数
                For j = i * 每段长 + 每段长 To C.Count - 1
                    l.Add(C(j))
                Next
            End If
            If l.Count = 0 Then
                '必然是取到最后一段了
                Continue For
            Else
                R.Add(l)
            End If
        Next
        Return R
    End Function

    ''' <summary>
    ''' 获取值的字符串表示
    ''' </summary>
    <Extension()> Function 取字符串值(T As DORVAZO.键值II(Of FieldInfo, Object), Optional 默认值 As String = "", Optional 非值类型加上单引号 As Boolean = False, Optional True类型值表示为 As String = "True", Optional False类型值表示为 As String = "False", Optional 日期类型表示为 As Func(Of DateTime, String) = Nothing, Optional 图像类型表示为 As Func(Of Bitmap, String) = Nothing) As String
        Dim V = T.[值2]
        ' A null value gives 默认值 when it is non-empty; otherwise it gives "'无'" with quoting on,
        ' or an empty string.
        If V Is Nothing Then Return If(Not String.IsNullOrEmpty(默认值), 默认值, If(非值类型加上单引号, "'无'", "")) '强空类型
        ' Date and image results carry a leading quote even when 非值类型加上单引号 is False, unless a
        ' callback is given.
        If T.[值].FieldType = GetType(DateTime) Then
            Return If(日期类型表示为 IsNot Nothing, 日期类型表示为(CType(V, DateTime)), "'" & CType(V, DateTime).ToYyyyMMddHHmmssString(True, False, "-"c, ":"c))
        ElseIf T.[值].FieldType = GetType(Bitmap) Then
            Return If(图像类型表示为 IsNot Nothing, 图像类型表示为(CType(V, Bitmap)), "'" & CType(V, Bitmap).转Base64字符串)
        ElseIf T.[值].FieldType = GetType(Image) Then
            ' A field declared as Image must hold a Bitmap at run time, or this cast throws.
            Dim O As Bitmap = CType(V, Bitmap)
            Return If(图像类型表示为 IsNot Nothing, 图像类型表示为(O), "'" & CType(V, Bitmap).转Base64字符串)
        ElseIf T.[值].FieldType = GetType([Boolean]) Then
            Return If(CType(V, [Boolean]), True类型值表示为, False类型值表示为)
        ElseIf Not T.[值].FieldType.IsValueType Then
            Return If(非值类型加上单引号, "'" & CStr(V), CStr(V))
        End If
        ' Remaining value types, such as numbers, are returned as Object and converted to String
        ' implicitly.
        Return V
    End Function

    ''' <summary>
    ''' Mirrors the FieldInfo overload, using the property's declared type instead.
    ''' </summary>
    <Extension()> Function 取字符串值(T As DORVAZO.键值II(Of PropertyInfo, Object), Optional 默认值 As String = "", Optional 非值类型加上单引号 As Boolean = False, Optional True类型值表示为 As String = "True", Optional False类型值表示为 As String = "False", Optional 日期类型表示为 As Func(Of DateTime, String) = Nothing, Optional 图像类型表示为 As Func(Of Bitmap, String) = Nothing) As String
        Dim V = T.[值2]
        If V Is Nothing Then Return If(Not String.IsNullOrEmpty(默认值), 默认值, If(非值类型加上单引号, "'无'", "")) '强空类型
        If T.[值].PropertyType = GetType(DateTime) Then
            Return If(日期类型表示为 IsNot Nothing, 日期类型表示为(CType(V, DateTime)), "'" & CType(V, DateTime).ToYyyyMMddHHmmssString(True, False, "-"c, ":"c))
        ElseIf T.[值].PropertyType = GetType(Bitmap) Then
            Return If(图像类型表示为 IsNot Nothing, 图像类型表示为(CType(V, Bitmap)), "'" & CType(V, Bitmap).转Base64字符串)
        ElseIf T.[值].PropertyType = GetType(Image) Then
            Dim O As Bitmap = CType(V, Bitmap)
            Return If(图像类型表示为 IsNot Nothing, 图像类型表示为(O), "'" & CType(V, Bitmap).转Base64字符串)
        ElseIf T.[值].PropertyType = GetType([Boolean]) Then
            Return If(CType(V, [Boolean]), True类型值表示为, False类型值表示为)
        ElseIf Not T.[值].PropertyType.IsValueType Then
            Return If(非值类型加上单引号, "'" & CStr(V), CStr(V))
        End If
        Return V
    End Function

    ''' <summary>
    ''' 是否为True
    ''' </summary>
    <Extension()> Function 是True(S As String) As Boolean
        ' Compares against "true" without regard to case, so "TRUE" passes and a null text counts
        ' as empty and fails.
        Return (If(S Is Nothing, "", S).ToLower = True.ToString.ToLower)
    End Function

    ''' <summary>
    ''' 是否为False
    ''' </summary>
    <Extension()> Function 是False(S As String) As Boolean
        Return (If(S Is Nothing, "", S).ToLower = False.ToString.ToLower)
    End Function

    ''' <summary>
    ''' Items are always cleared; groups and columns are removed unless their flags are passed as
    ''' False.
    ''' </summary>
    <Extension()> Sub 清空(Lv As ListView, Optional 清空所有分组 As Boolean = True, Optional 清空所有列 As Boolean = True)
        Lv.Items.Clear()
        If 清空所有分组 Then Lv.Groups.Clear()
        If 清空所有列 Then Lv.Columns.Clear()
    End Sub
End Module
End Namespace

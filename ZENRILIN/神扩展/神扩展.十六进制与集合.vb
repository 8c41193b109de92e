' Extension helpers that turn numbers and byte arrays into hex text, parse binary strings and join
' lists into multi-line text. They also add, index, remove and deduplicate items in List,
' Dictionary and ICollection, and snap an integer to a defined enum value. The methods share no
' state and none calls another, except that the hex overloads all end in ToHexStrings. The numeric
' hex overloads differ only in the type passed to BitConverter.GetBytes.
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace ZENRILIN.神扩展
Partial Module 神扩展

    ''' <summary>
    ''' Snaps d to a defined value of e's enum type. The values are collected as Integer and sorted
    ''' ascending, so neighbouring entries bound each gap. With values 0, 4, 8: d=9 gives 8, d=4
    ''' gives 4, and d=5 gives 4. If d is below the smallest value, 结果 stays 0 and "0" is parsed.
    ''' </summary>
    <Extension>
    Private Function FindEnumByValue(e As [Enum], d As Integer) As [Enum]
        Dim values As New List(Of Integer)
        遍历(Of Object)([Enum].GetValues(e.GetType()), Sub(v) values.Add(CInt(v)))
        values = 排序(Of Integer)(values, Function(v) v, 排序顺序.升序)

        Dim 结果 As Integer = 0
        Dim 已找到 As Boolean = False
        Dim 最大 As Integer = 最大值(values)

        ' Any d at or above the largest value maps to that value, so the gap search below never
        ' has to handle an upper end that is open.
        If d >= 最大 Then
            Return CType([Enum].Parse(e.GetType(), CStr(最大)), [Enum])
        End If

        For j As Integer = 0 To values.Count - 1
            If d = values(j) Then
                结果 = values(j)
                已找到 = True
                Exit For
            End If
        Next

        If Not 已找到 Then
            ' Walks the adjacent pairs from the top down and takes the lower bound of the first
            ' pair holding d. For 0, 4, 8 and d=5, t=1 tests 4 <= 5 <= 8 and picks 4.
            For t As Integer = values.Count - 2 To 0 Step -1
                If d >= values(t) AndAlso d <= values(t + 1) Then
                    结果 = values(t)
                    Exit For
                End If
            Next
        End If

        Return CType([Enum].Parse(e.GetType(), CStr(结果)), [Enum])
    End Function

    <Extension>
    Public Function 反转(ByVal Bts As Byte()) As Byte()
        Dim lst As New List(Of Byte)
        For I As Integer = Bts.Length - 1 To 0 Step -1
            lst.Add(Bts(I))
        Next
        Return lst.ToArray
    End Function

#Region "16进制字符串 转换"
    <Extension>
    Public Function 转16进制字符串(Bts As Byte(), Optional 分割符 As String = " ") As String
        Return Bts.ToHexStrings(分割符)
    End Function

    <Extension>
    Public Function 转16进制字符串(ByVal N As Int16, Optional 分割符 As String = " ", Optional 低前高后顺序 As Boolean = False) As String
        Dim Bts As Byte() = BitConverter.GetBytes(N)
        If 低前高后顺序 Then Array.Reverse(Bts)
        Return Bts.ToHexStrings(分割符)
    End Function
    <Extension>
    Public Function 转16进制字符串(ByVal N As Int32, Optional 分割符 As String = " ", Optional 低前高后顺序 As Boolean = False) As String
        Dim Bts As Byte() = BitConverter.GetBytes(N)
        If 低前高后顺序 Then Array.Reverse(Bts)
        Return Bts.ToHexStrings(分割符)
    End Function
    <Extension>
    Public Function 转16进制字符串(ByVal N As Int64, Optional 分割符 As String = " ", Optional 低前高后顺序 As Boolean = False) As String
        Dim Bts As Byte() = BitConverter.GetBytes(N)
        If 低前高后顺序 Then Array.Reverse(Bts)
        Return Bts.ToHexStrings(分割符)
    End Function

    <Extension>
    Public Function 转16进制字符串(ByVal N As UInt16, Optional 分割符 As String = " ", Optional 低前高后顺序 As Boolean = False) As String
        Dim Bts As Byte() = BitConverter.GetBytes(N)
        If 低前高后顺序 Then Array.Reverse(Bts)
        Return Bts.ToHexStrings(分割符)
    End Function
    <Extension>
    Public Function 转16进制字符串(ByVal N As UInt32, Optional 分割符 As String = " ", Optional 低前高后顺序 As Boolean = False) As String
        Dim Bts As Byte() = BitConverter.GetBytes(N)
        If 低前高后顺序 Then Array.Reverse(Bts)
        Return Bts.ToHexStrings(分割符)
    End Function
    <Extension>
    Public Function 转16进制字符串(ByVal N As UInt64, Optional 分割符 As String = " ", Optional 低前高后顺序 As Boolean = False) As String
        Dim Bts As Byte() = BitConverter.GetBytes(N)
        If 低前高后顺序 Then Array.Reverse(Bts)
        Return Bts.ToHexStrings(分割符)
    End Function

    <Extension>
    Public Function 转16进制字符串(ByVal N As Single, Optional 分割符 As String = " ", Optional 低前高后顺序 As Boolean = False) As String
        Dim Bts As Byte() = BitConverter.GetBytes(N)
        If 低前高后顺序 Then Array.Reverse(Bts)
        Return Bts.ToHexStrings(分割符)
    End Function

    <Extension>
    Public Function 转16进制字符串(ByVal N As Double, Optional 分割符 As String = " ", Optional 低前高后顺序 As Boolean = False) As String
        Dim Bts As Byte() = BitConverter.GetBytes(N)
        If 低前高后顺序 Then Array.Reverse(Bts)
        Return Bts.ToHexStrings(分割符)
    End Function

#End Region

    <Extension>
    Public Function 转换自2进制字符串(ByVal N As Int16, ByVal 字符串 As String) As String
        Return Convert.ToInt16(字符串, 2).ToString
    End Function
    <Extension>
    Public Function 转换自2进制字符串(ByVal N As Int64, ByVal 字符串 As String) As String
        Return Convert.ToInt64(字符串, 2).ToString
    End Function


    <Extension>
    Public Function 转多行字符串(Of T)(ByVal Lst As List(Of T)) As String

        Dim tb As Boolean = GetType(T) Is GetType(Byte())

        Dim Ls As New List(Of String)
        For I As Integer = 0 To Lst.Count - 1
            If tb Then
                ' A generic T cannot be converted straight to Byte(), so the element is boxed to
                ' Object first.
                Dim Bs = CType(CType(Lst(I), Object), Byte())
                Ls.Add(Bs.ToHexStrings)
            Else
                Ls.Add(Lst(I).ToString)
            End If

        Next
        Return Join(Ls.ToArray, vbCrLf)
    End Function

    <Extension>
    Public Function 转多行字符串(ByVal Lst As List(Of Byte()), Optional 分割符 As String = " ") As String
        Dim Ls As New List(Of String)
        For I As Integer = 0 To Lst.Count - 1
            Ls.Add(Lst(I).ToHexStrings(分割符))
        Next
        Return Join(Ls.ToArray, vbCrLf)
    End Function


    <Extension>
    Public Function 添加(Of T)(ByVal Lst As List(Of T), ByVal Obj As T, Optional 不为空时添加 As Boolean = False) As T
        If Obj Is Nothing Then Return Nothing
        Lst.Add(Obj)
        Return Obj
    End Function
    <Extension>
    Public Function 添加(Of T1, T2)(ByVal Dic As Dictionary(Of T1, T2), ByVal KeyValue As KeyValuePair(Of T1, T2)) As KeyValuePair(Of T1, T2)
        ' Dictionary.Add throws on a duplicate key, so the pair is returned only when it was
        ' actually inserted.
        Dic.Add(KeyValue.Key, KeyValue.Value)
        Return KeyValue
    End Function

    <Extension>
    Public Function 序号(Of T1, T2)(ByVal Dic As Dictionary(Of T1, T2), 指定序号 As Integer) As KeyValuePair(Of T1, T2)
        Dim it As IDictionaryEnumerator = Dic.GetEnumerator()
        Dim idx As Integer = 0
        While it.MoveNext = True
            If idx = 指定序号 Then

                Return CType(it.Current, KeyValuePair(Of T1, T2))

            End If
            idx += 1
        End While

        Return Nothing
    End Function

    <Extension>
    Public Function 键(Of T1, T2)(ByVal KV As KeyValuePair(Of T1, T2)) As T1
        Return KV.Key
    End Function

    <Extension>
    Public Function 值(Of T1, T2)(ByVal KV As KeyValuePair(Of T1, T2)) As T2
        Return KV.Value
    End Function

    <Extension>
    Public Function 添加(Of T1, T2)(ByVal Dic As Dictionary(Of T1, T2), ByVal Key As T1, ByVal Value As T2) As KeyValuePair(Of T1, T2)
        ' The pair is built before Add, but a duplicate key makes Add throw, so nothing is
        ' returned in that case.
        Dim R As New KeyValuePair(Of T1, T2)(Key, Value)
        Dic.Add(Key, Value)
        Return R
    End Function

    <Extension>
    Public Sub 移除(Of T1, T2)(ByVal Dic As Dictionary(Of T1, T2), ByVal Key As T1)
        ' Dictionary.Remove ignores a missing key and returns False, which is discarded here.
        Dic.Remove(Key)
    End Sub


    <Extension>
    Public Sub 移除指定序号的项(Of T)(ByVal Lst As ICollection(Of T), ByVal nIndex As Integer)
        For idx As Integer = 0 To Lst.Count - 1
            If idx = nIndex Then
                Lst.Remove(Lst(idx))
                Return
            End If
        Next
    End Sub


    <Extension>
    Public Sub 清空(Of T)(ByVal Lst As ICollection(Of T))
        Lst.Clear()
    End Sub

    <Extension>
    Public Function 长度为零(ByVal Bts() As Object) As Boolean
        Return Bts.Length = 0
    End Function

    <Extension>
    Public Function 是空对象或零长度(Of T As Class)(ByVal Bts() As T) As Boolean
        If Bts Is Nothing Then
            Return True
        End If
        If Bts.Length = 0 Then
            Return True
        End If

        Return False
    End Function

    <Extension>
    Public Function 移除重复项(Of T)(ByVal S As ICollection, ByVal 判断目标 As Func(Of T, Object)) As List(Of T)
        Dim List As New List(Of T)
        Dim FianlList As New List(Of Object)
        For I As Integer = 0 To S.Count - 1
            Dim FVal = 判断目标(CType(S(I), T))
            If FianlList.Contains(FVal) = False Then
                FianlList.Add(FVal)
                List.Add(CType(S(I), T))
            End If
        Next
        Return List
    End Function

    <Extension>
    Public Function 移除重复项_高速无序(Of T)(ByVal S As ICollection, ByVal 判断目标 As Func(Of T, Object)) As List(Of T)
        Dim List As New List(Of T)
        For Each i In S
            Dim FVal = CType(判断目标(CType(i, T)), T)
            If List.Contains(FVal) = False Then List.Add(CType(i, T))
        Next
        Return List
    End Function

    <Extension>
    Public Function 移除重复项(Of T)(ByVal S As ICollection(Of T), ByVal 判断目标 As Func(Of T, Object)) As List(Of T)
        Dim List As New List(Of T)
        Dim FianlList As New List(Of Object)
        For I As Integer = 0 To S.Count - 1
            Dim FVal = 判断目标(S(I))

            If FianlList.Contains(FVal) = False Then
                FianlList.Add(FVal)
                List.Add(S(I))
            End If
        Next
        Return List
    End Function

    <Extension>
    Public Function 移除重复项(Of T)(ByVal S As ICollection(Of T)) As List(Of T)
        Dim List As New List(Of T)

        For I As Integer = 0 To S.Count - 1

            If List.Contains(S(I)) = False Then
                List.Add(S(I))
            End If
        Next
        Return List
    End Function

    <Extension>
    Public Function 移除重复项_高速无序(Of T)(ByVal S As ICollection(Of T), ByVal 判断目标 As Func(Of T, Object)) As List(Of T)
        Dim List As New List(Of T)
        For Each i In S
            If List.Contains(判断目标(i)) = False Then List.Add(i)
        Next
        Return List
    End Function

    <Extension>
    Public Function 移除重复项_高速无序(Of T)(ByVal S As ICollection(Of T)) As List(Of T)
        Dim List As New List(Of T)
        For Each i In S
            If List.Contains(i) = False Then List.Add(i)
        Next
        Return List
    End Function

    <Extension>
    Public Function 添加(ByVal C As Control.ControlCollection, ByVal 要添加的项 As Control) As Control
        C.Add(要添加的项)
        Return 要添加的项
    End Function


End Module

End Namespace

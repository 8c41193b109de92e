Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    Private ReadOnly 共享随机数 As New Random()

    ''' <summary>
    '''     截取指定范围 起始位置 + 截取长度 的 ICollection数组, 截取值不会改变原始集合中的内容，
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="S"></param>
    ''' <param name="起始位"></param>
    ''' <param name="长度"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 提取(Of T)(ByVal S As ICollection(Of T), ByVal 起始位 As UInteger, ByVal 长度 As UInteger) As List(Of T)
        Dim r As New List(Of T)
        ' The loop stops as soon as i reaches Count, so a range past the end returns only the
        ' items that exist, and a start past the end returns an empty list.
        For i As Integer = 起始位 To (起始位 + 长度) - 1
            If i >= S.Count Then Return r
            r.Add(S(i))
        Next

        Return r
    End Function

    ''' <summary>
    '''     根据 数组 位置数组 截取集合数组中的数字，返回值为一个新的 ICollection数组，这种截取不会改变原始集合中的内容，而是另起一个集合来返回
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="S"></param>
    ''' <param name="位置数组"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 提取(Of T)(ByVal S As ICollection(Of T), ByVal 位置数组 As UInteger()) As List(Of T)
        Dim r As New List(Of T)
        For i As Integer = 0 To 位置数组.Length - 1
            ' Positions at or past Count are skipped silently; order and repeats follow 位置数组, so
            ' Count 3 with {2, 5, 0} gives item 2 then item 0.
            If 位置数组(i) >= S.Count Then Continue For
            r.Add(S(位置数组(i)))
        Next
        Return r
    End Function

    ''' <summary>
    '''     随机提取集合中的一个值，它无视 提取数量和是否允许重复的条件
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="S"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 随机提取(Of T)(ByVal S As ICollection(Of T)) As T
        ' All calls share one Random, so calls within one clock tick still draw independently.
        ' Random.Next(0, 0) returns 0, so an empty collection asks for index 0.
        Dim r As Random = 共享随机数
        Dim 位置 As Integer
        SyncLock r
            位置 = r.Next(0, S.Count)
        End SyncLock
        Return S(位置)
    End Function

    ''' <summary>
    '''     提取指定集合的随机提取数量个，允许重复 , 重复时候可能会有多个一样的值
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="S"></param>
    ''' <param name="提取数量"></param>
    ''' <param name="允许重复"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 随机提取(Of T)(ByVal S As ICollection(Of T), ByVal 提取数量 As UInteger, Optional ByVal 允许重复 As Boolean = True) As List(Of T)
        ' This check also lets the no-repeat loop below finish, since at least 提取数量 distinct
        ' indices exist to draw.
        If 提取数量 > S.Count Then Throw New Exception("无效的指定函数，提取数量 > 集合 最大值")
        ' Zero yields Nothing, not an empty list.
        If 提取数量 = 0 Then Return Nothing

        '产生一个随机数集合， 因为是随机的所以集合中的值可能会重复
        Dim r As Random = 共享随机数
        Dim r1 As New List(Of Integer)
        Dim r2 As New List(Of T)
        SyncLock r
            For i As Integer = 0 To 提取数量 - 1
                Dim dd = r.Next(0, S.Count)
                If Not 允许重复 Then
                    '如果不允许重复，循环一直随机，直到值不存在在 r1 中
                    While r1.Contains(dd)
                        dd = r.Next(0, S.Count)
                    End While
                End If
                ' Indices are recorded even when repeats are allowed; r1 is only consulted in the
                ' no-repeat case.
                r1.Add(dd)
                r2.Add(S(dd))
            Next
        End SyncLock
        Return r2
    End Function

    ''' <summary>
    '''     截取集合从0到位置的字符，返回值为一个新的 ICollection数组，这种截取不会改变原始集合中的内容，而是另起一个集合来返回
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="S"></param>
    ''' <param name="长度"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 提取(Of T)(ByVal S As ICollection(Of T), ByVal 长度 As UInteger) As List(Of T)
        Dim r As New List(Of T)
        ' First 长度 items, or the whole collection if it is shorter.
        For i As Integer = 0 To 长度 - 1
            If i >= S.Count Then Return r
            r.Add(S(i))
        Next

        Return r
    End Function
End Module
End Namespace

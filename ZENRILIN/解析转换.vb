' Static helpers that find the minimum of an unsigned integer array and join the elements of an
' array, or of a ListBox item collection, into one delimited string. Each method throws a generic
' exception when given Nothing and otherwise visits the elements in index order. No state is
' shared between the methods, so they can be called in any order. The import lets the name
' ObjectCollection resolve to the ListBox item collection type.
Imports System.Windows.Forms.ListBox
Namespace ZENRILIN
Partial Public Class 解析转换

    ''' <summary>
    ''' 从数组中查找最小的一个值并进行返回,可用于抬头抬升俯仰俯降的轴数据计算
    ''' </summary>
    Partial Public Class 最小值
        ''' <summary>
        ''' Returns the smallest element, for example 3 for {7, 3, 9}. An empty array skips the loop
        ''' and returns UInteger.MaxValue, so callers cannot tell an empty input from one whose
        ''' minimum really is MaxValue.
        ''' </summary>
        Shared Function FindMinimum(Values As UInteger()) As UInteger
            ' Seeding with MaxValue means any element, including MaxValue itself, can become the
            ' result without a separate first-element case.
            Dim ZVal As UInteger = UInteger.MaxValue
            If (Values Is Nothing) Then Throw New System.Exception("参数错误")
            For i As Integer = 0 To Values.Length - 1
                Dim tmp As UInteger = Values(i)
                If (tmp < ZVal) Then
                    ZVal = tmp
                End If
            Next
            ' Converting to text and back with CUInt returns the same value as ZVal.
            Return CUInt(ZVal.ToString())
        End Function

        ''' <summary>
        ''' Same scan as the UInteger overload, with ULong.MaxValue as both the seed and the result
        ''' for an empty array.
        ''' </summary>
        Shared Function FindMinimum(Values As ULong()) As ULong
            Dim ZVal As ULong = ULong.MaxValue
            If (Values Is Nothing) Then Throw New System.Exception("参数错误")
            For i As Integer = 0 To Values.Length - 1
                Dim tmp As ULong = Values(i)
                If (tmp < ZVal) Then
                    ZVal = tmp
                End If
            Next
            Return CULng(ZVal.ToString())
        End Function
    End Class

    Partial Public Class 数组输出
        ''' <summary>
        ''' Gets each element's own ToString text and joins the pieces with the separator, so {1,
        ''' "a"} with "," gives "1,a". A Nothing element fails when ToString is called on it.
        ''' </summary>
        Public Shared Function 数组转字串(Values As Object(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            ' For an empty array len is -1, the loop runs zero times, and String.Join returns an
            ' empty string.
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        ''' <summary>
        ''' Booleans become "True" or "False", so {True, False} with ";" gives "True;False".
        ''' </summary>
        Public Shared Function 数组转字串(Values As Boolean(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        ''' <summary>
        ''' 将listbox控件的条目内容以分割符连接成字符串返回
        ''' </summary>
        Public Shared Function 数组转字串(Values As ObjectCollection, 分割符 As String) As String
            ' The list is the item collection of a ListBox, and its items are read in display
            ' order through Count and the indexer. A Nothing separator is treated by String.Join
            ' as an empty string.
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Count - 1
            For i As Integer = 0 To len
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        Public Shared Function 数组转字串(Values As Integer(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        Public Shared Function 数组转字串(Values As Single(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                ' Single.ToString follows the current culture, so the decimal mark can be a comma.
                ' With a comma separator, 1.5 and 2 could then read as "1,5,2".
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        Public Shared Function 数组转字串(Values As Double(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                ' Double values are formatted the same culture-dependent way as the Single
                ' overload.
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        ''' <summary>
        ''' With 以16进制方式 set, each byte becomes two uppercase hex digits, so {10, 255} with "-"
        ''' gives "0A-FF". Otherwise it gives "10-255".
        ''' </summary>
        Public Shared Function 数组转字串(Values As Byte(), 分割符 As String, Optional 以16进制方式 As Boolean = False) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            If (以16进制方式) Then
                Dim len As Integer = Values.Length - 1
                For i As Integer = 0 To len
                    ' "X2" pads to at least two digits, which keeps every byte the same width. For
                    ' example, 5 becomes "05".
                    blds.Add(Values(i).ToString("X2"))
                Next
            Else
                Dim len As Integer = Values.Length - 1
                For i As Integer = 0 To len
                    blds.Add(Values(i).ToString())
                Next
            End If

            Return String.Join(分割符, blds.ToArray())
        End Function

        Public Shared Function 数组转字串(Values As SByte(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                ' Negative SByte values keep their minus sign, so {-1, 2} with "," gives "-1,2".
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        Public Shared Function 数组转字串(Values As Int64(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        Public Shared Function 数组转字串(Values As Int16(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        Public Shared Function 数组转字串(Values As Decimal(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                ' Decimal.ToString keeps trailing zeros from the value's scale, so 1.50D prints as
                ' "1.50".
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function

        Public Shared Function 数组转字串(Values As UInt16(), 分割符 As String) As String
            If Values Is Nothing Then Throw New System.Exception("参数错误")
            Dim blds As New List(Of String)()
            Dim len As Integer = Values.Length - 1
            For i As Integer = 0 To len
                ' UInt16 values print as plain decimal digits from 0 to 65535.
                blds.Add(Values(i).ToString())
            Next
            Return String.Join(分割符, blds.ToArray())
        End Function


    End Class

End Class
End Namespace

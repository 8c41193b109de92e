' Computes the largest or smallest element of a numeric array, with one overload per element type.
' Each overload first rejects a null array by throwing a plain Exception. It then starts from the
' type's extreme opposite value and keeps the best element found in a single pass. Because of that
' seed, an empty array returns the type's MinValue for a maximum and its MaxValue for a minimum,
' rather than failing.
Namespace ZENRILIN
Partial Public Class 解析转换
    Partial Public Class 求最大值
        ''' <summary>
        ''' The running maximum is seeded with Long.MinValue and replaced only by strictly larger
        ''' values. For example, {3, -2, 7} goes from MinValue to 3 and then to 7.
        ''' </summary>
        Public Shared Function 最大值(Values() As Long) As Long
            ' The null check runs before enumeration, so a null array throws here with no message.
            If Values Is Nothing Then Throw New Exception()
            Dim mx As Long = Long.MinValue
            For Each v In Values
                If v > mx Then mx = v
            Next
            Return mx
        End Function
        Public Shared Function 最大值(Values() As Short) As Short
            If Values Is Nothing Then Throw New Exception()
            Dim mx As Short = Short.MinValue
            For Each v In Values
                If v > mx Then mx = v
            Next
            Return mx
        End Function
        Public Shared Function 最大值(Values() As Decimal) As Decimal
            If Values Is Nothing Then Throw New Exception()
            Dim mx As Decimal = Decimal.MinValue
            For Each v In Values
                If v > mx Then mx = v
            Next
            Return mx
        End Function
        ''' <summary>
        ''' The seed UShort.MinValue is 0. An empty array therefore returns 0, the same result as an
        ''' array holding only zeros.
        ''' </summary>
        Public Shared Function 最大值(Values() As UShort) As UShort
            If Values Is Nothing Then Throw New Exception()
            Dim mx As UShort = UShort.MinValue
            For Each v In Values
                If v > mx Then mx = v
            Next
            Return mx
        End Function
        Public Shared Function 最大值(Values() As UInteger) As UInteger
            If Values Is Nothing Then Throw New Exception()
            Dim mx As UInteger = UInteger.MinValue
            For Each v In Values
                If v > mx Then mx = v
            Next
            Return mx
        End Function
        ''' <summary>
        ''' The seed ULong.MinValue is 0, so an empty array returns 0.
        ''' </summary>
        Public Shared Function 最大值(Values() As ULong) As ULong
            If Values Is Nothing Then Throw New Exception()
            Dim mx As ULong = ULong.MinValue
            For Each v In Values
                If v > mx Then mx = v
            Next
            Return mx
        End Function
    End Class
    Partial Public Class 最小值
        ''' <summary>
        ''' The running minimum is seeded with Integer.MaxValue and replaced only by strictly
        ''' smaller values. For example, {4, 9, -1} returns -1, and an empty array returns
        ''' Integer.MaxValue.
        ''' </summary>
        Public Shared Function Min(Values() As Integer) As Integer
            If Values Is Nothing Then Throw New Exception()
            Dim m As Integer = Integer.MaxValue
            For Each v In Values
                If v < m Then m = v
            Next
            Return m
        End Function

        ''' <summary>
        ''' Any comparison with NaN is false, so NaN elements are never chosen. An all-NaN or empty
        ''' array returns Single.MaxValue.
        ''' </summary>
        Public Shared Function Min(Values() As Single) As Single
            If Values Is Nothing Then Throw New Exception()
            Dim m As Single = Single.MaxValue
            For Each v In Values
                If v < m Then m = v
            Next
            Return m
        End Function

        ''' <summary>
        ''' As with Single, NaN elements are skipped, and an empty or all-NaN array returns
        ''' Double.MaxValue.
        ''' </summary>
        Public Shared Function Min(Values() As Double) As Double
            If Values Is Nothing Then Throw New Exception()
            Dim m As Double = Double.MaxValue
            For Each v In Values
                If v < m Then m = v
            Next
            Return m
        End Function

        ''' <summary>
        ''' An empty array returns Byte.MaxValue, which is 255.
        ''' </summary>
        Public Shared Function Min(Values() As Byte) As Byte
            If Values Is Nothing Then Throw New Exception()
            Dim m As Byte = Byte.MaxValue
            For Each v In Values
                If v < m Then m = v
            Next
            Return m
        End Function
        Public Shared Function Min(Values() As SByte) As SByte
            If Values Is Nothing Then Throw New Exception()
            Dim m As SByte = SByte.MaxValue
            For Each v In Values
                If v < m Then m = v
            Next
            Return m
        End Function
        Public Shared Function Min(Values() As Long) As Long
            If Values Is Nothing Then Throw New Exception()
            Dim m As Long = Long.MaxValue
            For Each v In Values
                If v < m Then m = v
            Next
            Return m
        End Function

        Public Shared Function Min(Values() As Short) As Short
            If Values Is Nothing Then Throw New Exception()
            Dim m As Short = Short.MaxValue
            For Each v In Values
                If v < m Then m = v
            Next
            Return m
        End Function

        ''' <summary>
        ''' Because the test is strict, equal values written with different scale, such as 1.0 and
        ''' 1.00, keep whichever comes first.
        ''' </summary>
        Public Shared Function Min(Values() As Decimal) As Decimal
            If Values Is Nothing Then Throw New Exception()
            Dim m As Decimal = Decimal.MaxValue
            For Each v In Values
                If v < m Then m = v
            Next
            Return m
        End Function

        ''' <summary>
        ''' An empty array returns UShort.MaxValue, which is 65535.
        ''' </summary>
        Public Shared Function Min(Values() As UShort) As UShort
            If Values Is Nothing Then Throw New Exception()
            Dim m As UShort = UShort.MaxValue
            For Each v In Values
                If v < m Then m = v
            Next
            Return m
        End Function
    End Class
End Class
End Namespace

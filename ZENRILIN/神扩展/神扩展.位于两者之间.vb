' Six overloads of one extension method test whether a number lies between two bounds that may be
' given in either order, one overload each for UInt64, Decimal, Integer, Short, Long and Double.
' Each overload first tries the bounds as low-then-high and, if that fails, as high-then-low. The
' optional flag switches between inclusive and exclusive comparison. The overloads share no state,
' and each needs only comparison, so no subtraction can overflow.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 获取UInt64 是否位于第1个数与第2个数之间,两数顺序不限['返回[是否位于两数之间]]
    ''' </summary>
    ''' <param name="N"></param>
    ''' <param name="第1个数">第1个边界值</param>
    ''' <param name="第2个数">第2个边界值</param>
    ''' <param name="含数1数2">是否包含数1数2.默认为[真],如果值为[真]则该数包含数1数2,如果为[假]则不包含</param>
    ''' <returns>位于两数之间返回[真],反之返回[假]</returns>
    <Runtime.CompilerServices.Extension>
    Public Function 位于两者之间(N As UInt64, ByVal 第1个数 As UInt64, ByVal 第2个数 As UInt64, Optional 含数1数2 As Boolean = True) As Boolean
        ' With the flag True the bounds count as inside. With equal bounds, such as 3 and 3, only
        ' N = 3 passes.
        If 含数1数2 Then
            ' This branch treats the first bound as the lower one. For N = 5 with bounds 10 and 1
            ' it fails (5 >= 10 is False), and the next branch, which treats the second bound as
            ' lower, returns True.
            If N >= 第1个数 AndAlso N <= 第2个数 Then
                Return True
            ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                Return True
            End If
        Else
            ' With the flag False the bounds are outside. Equal bounds then always give False,
            ' because N > 3 and N < 3 cannot both hold. For N = 10 with bounds 10 and 1 the result
            ' is False, but with the flag True it is True.
            If N > 第1个数 AndAlso N < 第2个数 Then
                Return True
            ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                Return True
            End If
        End If
        ' This is reached when neither bound order holds N, so it is outside the range in both
        ' orders.
        Return False
    End Function

    ''' <summary>
    ''' 获取Decimal 是否位于第1个数与第2个数之间,两数顺序不限['返回[是否位于两数之间]]
    ''' </summary>
    ''' <param name="N"></param>
    ''' <param name="第1个数">第1个边界值</param>
    ''' <param name="第2个数">第2个边界值</param>
    ''' <param name="含数1数2">是否包含数1数2.默认为[真],如果值为[真]则该数包含数1数2,如果为[假]则不包含</param>
    ''' <returns>位于两数之间返回[真],反之返回[假]</returns>
    <Runtime.CompilerServices.Extension>
    Public Function 位于两者之间(N As Decimal, ByVal 第1个数 As Decimal, ByVal 第2个数 As Decimal, Optional 含数1数2 As Boolean = True) As Boolean
        ' Decimal comparison uses numeric value, so 1.0 and 1.00 compare as equal and an inclusive
        ' bound of 1.00 admits N = 1.0.
        If 含数1数2 Then
            If N >= 第1个数 AndAlso N <= 第2个数 Then
                Return True
            ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                Return True
            End If
        Else
            If N > 第1个数 AndAlso N < 第2个数 Then
                Return True
            ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 获取Integer 是否位于第1个数与第2个数之间,两数顺序不限['返回[是否位于两数之间]]
    ''' </summary>
    ''' <param name="N"></param>
    ''' <param name="第1个数">第1个边界值</param>
    ''' <param name="第2个数">第2个边界值</param>
    ''' <param name="含数1数2">是否包含数1数2.默认为[真],如果值为[真]则该数包含数1数2,如果为[假]则不包含</param>
    ''' <returns>位于两数之间返回[真],反之返回[假]</returns>
    <Runtime.CompilerServices.Extension>
    Public Function 位于两者之间(ByVal N As Integer, ByVal 第1个数 As Integer, ByVal 第2个数 As Integer, Optional ByVal 含数1数2 As Boolean = True) As Boolean
        ' This overload follows the same two-order test as the UInt64 one. Negative bounds work
        ' the same way: N = -2 with bounds 0 and -5 passes on the second branch.
        If 含数1数2 Then
            If N >= 第1个数 AndAlso N <= 第2个数 Then
                Return True
            ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                Return True
            End If
        Else
            If N > 第1个数 AndAlso N < 第2个数 Then
                Return True
            ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 获取Short 是否位于第1个数与第2个数之间,两数顺序不限['返回[是否位于两数之间]]
    ''' </summary>
    ''' <param name="N"></param>
    ''' <param name="第1个数">第1个边界值</param>
    ''' <param name="第2个数">第2个边界值</param>
    ''' <param name="含数1数2">是否包含数1数2.默认为[真],如果值为[真]则该数包含数1数2,如果为[假]则不包含</param>
    ''' <returns>位于两数之间返回[真],反之返回[假]</returns>
    <Runtime.CompilerServices.Extension>
    Public Function 位于两者之间(N As Short, ByVal 第1个数 As Int16, ByVal 第2个数 As Int16, Optional ByVal 含数1数2 As Boolean = True) As Boolean
        ' The bounds are declared Int16, which is the same type as Short, so the comparisons need
        ' no widening.
        If 含数1数2 Then
            If N >= 第1个数 AndAlso N <= 第2个数 Then
                Return True
            ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                Return True
            End If
        Else
            If N > 第1个数 AndAlso N < 第2个数 Then
                Return True
            ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 获取Long 是否位于第1个数与第2个数之间,两数顺序不限['返回[是否位于两数之间]]
    ''' </summary>
    ''' <param name="N"></param>
    ''' <param name="第1个数">第1个边界值</param>
    ''' <param name="第2个数">第2个边界值</param>
    ''' <param name="含数1数2">是否包含数1数2.默认为[真],如果值为[真]则该数包含数1数2,如果为[假]则不包含</param>
    ''' <returns>位于两数之间返回[真],反之返回[假]</returns>
    <Runtime.CompilerServices.Extension>
    Public Function 位于两者之间(N As Int64, ByVal 第1个数 As Int64, ByVal 第2个数 As Int64, Optional ByVal 含数1数2 As Boolean = True) As Boolean
        ' For Long, extreme values such as Int64.MinValue and Int64.MaxValue as bounds admit every
        ' N when inclusive.
        If 含数1数2 Then
            If N >= 第1个数 AndAlso N <= 第2个数 Then
                Return True
            ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                Return True
            End If
        Else
            If N > 第1个数 AndAlso N < 第2个数 Then
                Return True
            ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 获取Double 是否位于第1个数与第2个数之间,两数顺序不限['返回[是否位于两数之间]]
    ''' </summary>
    ''' <param name="N"></param>
    ''' <param name="第1个数">第1个边界值</param>
    ''' <param name="第2个数">第2个边界值</param>
    ''' <param name="含数1数2">是否包含数1数2.默认为[真],如果值为[真]则该数包含数1数2,如果为[假]则不包含</param>
    ''' <returns>位于两数之间返回[真],反之返回[假]</returns>
    <Runtime.CompilerServices.Extension>
    Public Function 位于两者之间(N As Double, ByVal 第1个数 As Double, ByVal 第2个数 As Double, Optional ByVal 含数1数2 As Boolean = True) As Boolean
        ' Any comparison with Double.NaN is False, so a NaN value for N or for either bound makes
        ' both branches fail and the result False.
        If 含数1数2 Then
            If N >= 第1个数 AndAlso N <= 第2个数 Then
                Return True
            ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                Return True
            End If
        Else
            If N > 第1个数 AndAlso N < 第2个数 Then
                Return True
            ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                Return True
            End If
        End If
        ' Infinite bounds compare normally, so bounds of negative infinity and 0 hold every
        ' negative finite N.
        Return False
    End Function
End Module
End Namespace

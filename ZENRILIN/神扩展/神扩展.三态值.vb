Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    Partial Structure 三态值

        Implements IComparable, IComparable(Of 三态值), IEquatable(Of 三态值)

        ''' <summary>
        ''' Text is compared by name only when the trimmed text occurs inside "真假未知". For example,
        ''' state 1 compared with " 真 " gives True. The default code 0 always gives False.
        ''' </summary>
        Public Shared Operator =(ByVal B As 三态值, ByVal A As String) As Boolean
            If “真假未知”.IndexOf(Trim(A)) <> -1 Then
                Select Case B._state
                    Case 1
                        Return “真” = Trim(A)
                    Case 2
                        Return “假” = Trim(A)
                    Case 3
                        Return “未知” = Trim(A)
                    Case Else
                        Return False
                End Select
            ElseIf “10-1”.IndexOf(A) <> -1 Then
                Select Case B._state
                    Case 1
                        Return "1" = A
                    Case 2
                        Return "0" = A
                    Case 3
                        Return "-1" = A
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If
        End Operator

        ''' <summary>
        ''' For the two known text forms this returns the opposite of =. Text that fits neither form
        ''' returns False here too, so "abc" makes both = and &lt;&gt; False.
        ''' </summary>
        Public Shared Operator <>(ByVal B As 三态值, ByVal A As String) As Boolean
            If “真假未知”.IndexOf(Trim(A)) <> -1 Then
                Select Case B._state
                    Case 1
                        Return “真” <> Trim(A)
                    Case 2
                        Return “假” <> Trim(A)
                    Case 3
                        Return “未知” <> Trim(A)
                    Case Else
                        Return True
                End Select
            ElseIf “10-1”.IndexOf(A) <> -1 Then
                Select Case B._state
                    Case 1
                        Return "1" <> A
                    Case 2
                        Return "0" <> A
                    Case 3
                        Return "-1" <> A
                    Case Else
                        Return True
                End Select
            Else
                Return False
            End If
        End Operator


        '   逻辑运算。
        Public Shared Operator =(ByVal A As Integer, ByVal B As 三态值) As Boolean
            ' This compares the internal code, not the text digits: Parse("0") = 2 is True, while
            ' Parse("0") = 0 is False.
            Return B._state = A
        End Operator

        Public Shared Operator <>(ByVal A As Integer, ByVal B As 三态值) As Boolean
            Return Not B._state = A
        End Operator

        Public Shared Operator =(ByVal B As 三态值, ByVal A As Integer) As Boolean
            Return B._state = A
        End Operator

        Public Shared Operator <>(ByVal B As 三态值, ByVal A As Integer) As Boolean
            Return Not B._state = A
        End Operator


        ''' <summary>
        ''' Parse does not trim, so " 1" throws. The mapping matches the String conversion below:
        ''' "1" or 真 gives code 1, "0" or 假 gives 2, and "-1" or 未知 gives 3.
        ''' </summary>
        Public Shared Function Parse(ByVal value As String) As 三态值
            Select Case UCase(value)
                Case "1", "真"
                    ' The Integer conversion turns these codes into state 1, 2 or 3.
                    Return 1
                Case "0", "假"
                    Return 2
                Case "-1", "未知"
                    Return 3
                Case Else
                    Throw New InvalidCastException($"'{value}' 不是有效的三态类型！")
            End Select

        End Function

        ''' <summary>
        ''' The parsed value is returned and result only reports success.
        ''' </summary>
        Public Shared Function TryParse(ByVal value As String, ByRef result As Boolean) As 三态值

            ' Set before the Select, and cleared only in Case Else.
            result = True
            Select Case UCase(value)
                Case "1", "真"
                    Return 1

                Case "0", "假"
                    Return 2

                Case "-1", "未知"
                    Return 3

                Case Else
                    result = False
                    ' This is the default value with code 0, which equals none of the three states
                    ' and shows as empty text.
                    Return Nothing

            End Select

        End Function


        ''' <summary>
        ''' Same mapping as Parse, but _state is set directly. Bad text throws InvalidCastException,
        ''' so an implicit conversion can throw.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal S As String) As 三态值
            Dim MB As 三态值
            Select Case UCase(S)
                Case "1", "真"
                    MB._state = 1 : Return MB
                Case "0", "假"
                    MB._state = 2 : Return MB
                Case "-1", "未知"
                    MB._state = 3 : Return MB
                Case Else
                    Throw New InvalidCastException($"'{S}' 不是有效的三态类型！")
            End Select
        End Operator

        ''' <summary>
        ''' Unlike the String conversion, an invalid number throws a plain Exception rather than
        ''' InvalidCastException.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal S As Integer) As 三态值
            Dim MB As 三态值
            ' Only the internal codes 1 to 3 are accepted here, so -1 and 0 throw.
            Select Case S
                Case 1
                    MB._state = 1 : Return MB
                Case 2
                    MB._state = 2 : Return MB
                Case 3
                    MB._state = 3 : Return MB
                Case Else
                    Throw New Exception($"'{S}' 不是有效的三态类型！")
            End Select
        End Operator

        ''' <summary>
        ''' Gives the internal code, not the text digits. False gives 2, and the default value gives
        ''' 0.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal S As 三态值) As Int32
            Return S._state
        End Operator
        Public Shared Widening Operator CType(ByVal S As 三态值) As String
            ' This gives the digits that Parse and the String conversion read, for example "0"
            ' for false and "-1" for unknown.
            Select Case S._state
                Case 2
                    Return "0"
                Case 3
                    Return "-1"
                Case Else
                    ' Code 1 gives "1". The default code 0 gives "0", which Parse then reads back
                    ' as false, code 2.
                    Return CStr(S._state)
            End Select
        End Operator
        ''' <summary>
        ''' The resulting order is default (0), true (1), false (2), unknown (3).
        ''' </summary>
        Public Function CompareTo(other As 三态值) As Integer Implements IComparable(Of 三态值).CompareTo
            ' This orders by the internal code and returns 0 when the states match.
            Return Me._state.CompareTo(other._state)
        End Function

        ''' <summary>
        ''' These names are the same text that Parse and the String = operator accept.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case Me._state
                Case Is = 1
                    Return “真”
                Case Is = 2
                    Return “假”
                Case Is = 3
                    Return “未知”
                Case Else
                    ' Reached by the default value with code 0.
                    Return ""
            End Select
        End Function

        '   IEquatable接口实现。
        Function Equals(other As 三态值) As Boolean Implements IEquatable(Of 三态值).Equals
            ' Two values are equal exactly when their internal codes match, so two default values
            ' are equal to each other.
            Return Me._state = other._state
        End Function
    End Structure
 
End Module
End Namespace

' Defines 是否, a value type that wraps a single Boolean and converts implicitly to and from
' Boolean, Integer and String, with equality operators against Boolean and Integer operands.
' Integer conversions treat 0 as False and every other value as True. It also defines 文本编辑器, a
' settings holder for a text-editing prompt: length limit, multi-line flags, default and edited
' text, description, autocomplete items and whether empty text is allowed. Each property reads and
' writes its backing field directly with no validation, and the constructors only fill in these
' fields.
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展
    Partial Public Structure 三态值
    End Structure
    <ComVisible(True)>
    Structure 是否
        Implements IComparable, IComparable(Of 是否), IEquatable(Of 是否)
        ''' <summary>
        ''' The only state of 是否; a default-constructed 是否 therefore holds False.
        ''' </summary>
        Private def_value As Boolean
        ''' <summary>
        ''' A Nothing argument compares as equal (0) rather than as greater, and any other non-是否
        ''' object throws. Otherwise Boolean ordering applies, so False sorts before True.
        ''' </summary>
        Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If obj Is Nothing Then Return 0
            If Not TypeOf obj Is 是否 Then Throw New Exception("obj must be Tristate object")
            Return Me.def_value.CompareTo(CType(obj, 是否).def_value)
        End Function
#Region "两个是否互转"
        Public Shared Operator =(ByVal A As Boolean, ByVal B As 是否) As Boolean
            Return A = B.def_value
        End Operator
        Public Shared Operator <>(ByVal A As Boolean, ByVal B As 是否) As Boolean
            Return A <> B.def_value
        End Operator
        Public Shared Operator =(ByVal B As 是否, ByVal A As Boolean) As Boolean
            Return A = B.def_value
        End Operator
        Public Shared Operator <>(ByVal B As 是否, ByVal A As Boolean) As Boolean
            Return A <> B.def_value
        End Operator
        ''' <summary>
        ''' Comparing an Integer with Nothing is the same as comparing it with 0. So 0 = x holds
        ''' when x is False, and any nonzero integer matches only True; for example, 5 = True gives
        ''' True and 0 = True gives False.
        ''' </summary>
        Public Shared Operator =(ByVal A As Integer, ByVal B As 是否) As Boolean
            If A = Nothing Then Return Not B.def_value
            Return B.def_value
        End Operator
        Public Shared Operator <>(ByVal A As Integer, ByVal B As 是否) As Boolean
            ' For A = 0 this returns the wrapped value, so 0 <> True is True and 0 <> False is
            ' False. For a nonzero A, the result is true only when the wrapped value is False.
            If A = Nothing Then Return If(B.def_value = False, False, True)
            Return Not B.def_value
        End Operator
        Public Shared Operator =(ByVal B As 是否, ByVal A As Integer) As Boolean
            If A = Nothing Then Return Not B.def_value
            Return B.def_value
        End Operator
        Public Shared Operator <>(ByVal B As 是否, ByVal A As Integer) As Boolean
            If A = Nothing Then Return If(B.def_value = False, False, True)
            Return Not B.def_value
        End Operator
#End Region
        ''' <summary>
        ''' Maps 0 to False and every other value, negatives included, to True, relying on the
        ''' Boolean-to-是否 widening operator for the return.
        ''' </summary>
        Public Shared Function Parse(ByVal value As Integer) As 是否
            Select Case value
                Case 0
                    Return False
                Case Else
                    Return True
            End Select
        End Function
        Public Shared Function Parse(ByVal value As Boolean) As 是否
            Return value
        End Function
        ''' <summary>
        ''' result is set to True for every input, and the mapping matches Parse, so 0 gives False
        ''' and 7 gives True.
        ''' </summary>
        Public Shared Function TryParse(ByVal value As Integer, ByRef result As Boolean) As 是否
            result = True
            Select Case value
                Case 0
                    Return False
                Case Else
                    Return True
            End Select
        End Function
        Public Shared Function TryParse(ByVal value As Boolean, ByRef result As Boolean) As 是否
            result = True
            Return value
        End Function
        ''' <summary>
        ''' Case Nothing on an Integer matches 0, so 0 becomes False and any other integer becomes
        ''' True.
        ''' </summary>
        Public Shared Shadows Widening Operator CType(ByVal S As Integer) As 是否
            Dim ovj As New 是否
            Select Case S
                Case Nothing
                    ovj.def_value = False
                Case Else
                    ovj.def_value = True
            End Select
            Return ovj
        End Operator
        ''' <summary>
        ''' Only the exact strings "True" and "False" are recognised; under binary comparison
        ''' "true", "" or Nothing fall through and leave the default False.
        ''' </summary>
        Public Shared Shadows Widening Operator CType(ByVal S As String) As 是否
            Dim ovj As New 是否
            Select Case S
                Case "False"
                    ovj.def_value = False
                Case "True"
                    ovj.def_value = True
            End Select
            Return ovj
        End Operator
        Public Shared Shadows Widening Operator CType(ByVal S As Boolean) As 是否
            Dim ovj As New 是否
            ovj.def_value = S
            Return ovj
        End Operator
        Public Shared Shadows Widening Operator CType(ByVal S As 是否) As Boolean
            Return S.def_value
        End Operator
        ''' <summary>
        ''' Produces the same "True"/"False" text that the String-to-是否 operator accepts, so the
        ''' value round-trips through strings.
        ''' </summary>
        Public Shared Shadows Widening Operator CType(ByVal S As 是否) As String
            Return If(S.def_value = True, "True", "False")
        End Operator
        Public Overloads Function CompareTo(ByVal other As 是否) As Integer Implements IComparable(Of 是否).CompareTo
            Return Me.def_value.CompareTo(other.def_value)
        End Function
        Public Overrides Function ToString() As String
            Return If(def_value = True, "True", "False")
        End Function
        Public Overloads Function Equals(ByVal other As 是否) As Boolean Implements IEquatable(Of 是否).Equals
            Return Me.def_value = other.def_value
        End Function
    End Structure
    Partial Public Class 文本编辑器
        ''' <summary>
        ''' Integer.MaxValue means no practical limit until a caller sets one; the setter stores
        ''' zero or negative values as given.
        ''' </summary>
        Private _maxLength As Integer = Integer.MaxValue
        Private _multiLine As Boolean = False
        Private _defaultText As String = ""
        Private _editedText As String = Nothing
        Private _description As String = Nothing
        Private _defaultMultiLine As Boolean = False
        Private _owner As IWin32Window = Nothing
        ''' <summary>
        ''' Each editor starts with its own empty list, but the setter replaces the reference, so
        ''' callers may share a list or store Nothing.
        ''' </summary>
        Private _autoCompleteItems As List(Of String) = New List(Of String)
        Private _allowEmptyText As Boolean = False
        Private Shared _sharedEditor As 文本编辑器

        Public Property 最大字符数 As Integer
            Get
                Return _maxLength
            End Get
            Set(ByVal value As Integer)
                _maxLength = value
            End Set
        End Property
        Public Property 允许多行编辑 As Boolean
            Get
                Return _multiLine
            End Get
            Set(ByVal value As Boolean)
                _multiLine = value
            End Set
        End Property
        Public Property 默认输入文本 As String
            Get
                Return _defaultText
            End Get
            Set(ByVal value As String)
                _defaultText = value
            End Set
        End Property
        Public Property 编辑后的文本 As String
            Get
                Return _editedText
            End Get
            Set(ByVal value As String)
                _editedText = value
            End Set
        End Property
        Public Property 说明 As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property
        Public Property 默认多行编辑 As Boolean
            Get
                Return _defaultMultiLine
            End Get
            Set(ByVal value As Boolean)
                _defaultMultiLine = value
            End Set
        End Property
        Public Property 自动完成列表 As List(Of String)
            Get
                Return _autoCompleteItems
            End Get
            Set(ByVal value As List(Of String))
                _autoCompleteItems = value
            End Set
        End Property
        Public Property 允许输入空文本 As Boolean
            Get
                Return _allowEmptyText
            End Get
            Set(ByVal value As Boolean)
                _allowEmptyText = value
            End Set
        End Property

        ''' <summary>
        ''' Re-applies the same defaults as the field initializers and leaves 最大字符数 and 自动完成列表 at
        ''' their initial values.
        ''' </summary>
        Sub New()
            默认输入文本 = ""
            允许多行编辑 = False
            编辑后的文本 = Nothing
            说明 = Nothing
            默认多行编辑 = False
            允许输入空文本 = False
        End Sub

        ''' <summary>
        ''' 默认多行编辑 and 允许输入空文本 keep their field defaults of False.
        ''' </summary>
        Sub New(ByVal 说明 As String, ByVal 最大字符数 As Integer, Optional ByVal 默认输入文本 As String = "", Optional ByVal 允许多行编辑 As Boolean = False)
            ' The Me. qualifier is required because the parameters have the same names as the
            ' properties; without it, each line would assign the parameter to itself.
            Me.最大字符数 = 最大字符数
            Me.默认输入文本 = 默认输入文本
            Me.允许多行编辑 = 允许多行编辑
            Me.说明 = 说明
        End Sub

        ''' <summary>
        ''' Same as the overload above but without a length argument, so 最大字符数 stays at
        ''' Integer.MaxValue.
        ''' </summary>
        Sub New(ByVal 说明 As String, Optional 默认输入文本 As String = "", Optional ByVal 允许多行编辑 As Boolean = False)
            Me.默认输入文本 = 默认输入文本
            Me.允许多行编辑 = 允许多行编辑
            Me.说明 = 说明
        End Sub

    End Class

End Module
End Namespace

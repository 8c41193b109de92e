' A numeric text box that filters typing in two steps: OnKeyDown decides for each key and records
' the decision in 允许按下, then OnKeyPress drops the typed character when that flag is false. Digit
' keys, a single decimal point and editing or navigation keys get through. Enter clamps the text
' between 最小值 and 最大值 before raising 按回车键. Leaving the control turns colons into periods. Several
' keys raise events for the hosting form.
Imports System.ComponentModel

Namespace ZENRILIN
    <DefaultEvent("按回车键")>
    Partial Public Class DS数字输入框

        Private _最大值 As Decimal = 100
        Private _最小值 As Decimal = 0
        ''' <summary>
        ''' Set in OnKeyDown and read by the KeyPress that follows, because Handled in KeyDown alone
        ''' does not stop the character from being typed.
        ''' </summary>
        Private 允许按下 As Boolean = True

        Public Sub New()

            ' 该调用是设计器所必需的。
            InitializeComponent()

            ' 在 InitializeComponent() 调用之后添加任何初始化。

        End Sub

        <DefaultValue(100)>
        Public Property 最大值 As Decimal
            Get
                Return _最大值
            End Get
            Set(value As Decimal)
                ' Changing the maximum checks the current text at once: non-numeric text is
                ' cleared and a larger value is cut down, so "150" becomes "100" when the maximum
                ' is set to 100.
                _最大值 = value
                Try
                    If Not IsNumeric(Trim(Me.Text)) Then
                        Me.Text = ""
                    ElseIf CDec(Trim(Me.Text)) > _最大值 Then
                        Me.Text = CStr(_最大值)
                    End If
                Catch ex As Exception
                End Try
            End Set
        End Property

        <DefaultValue(0)>
        Public Property 最小值 As Decimal
            Get
                Return _最小值
            End Get
            Set(value As Decimal)
                ' Unlike the maximum, a new minimum leaves the current text alone and only takes
                ' effect on Enter.
                _最小值 = value
            End Set
        End Property

        ''' <summary>
        ''' After the KeyPress is processed the flag is reset to True, so each blocked key affects
        ''' only its own character.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If "".Equals(e.KeyChar.ToString) Then

            ElseIf Not 允许按下 Then
                e.Handled = True
            End If
            允许按下 = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)

            Dim kc As Keys = e.KeyCode

            Dim 当前文本 As String
            Dim Key字符串 As String
            Dim 错误 As Keys

            Select Case kc
                Case Keys.Back
                    e.Handled = False
                    允许按下 = True
                    RaiseEvent 按退格键(Me)
                Case Keys.Escape, Keys.Delete, Keys.Home, Keys.End, Keys.Up, Keys.Down
                    允许按下 = True
                    e.Handled = False
                Case Keys.Left, Keys.Right
                    允许按下 = True
                    RaiseEvent 按方向键(Me, e)
                Case Keys.OemMinus, Keys.Subtract
                    ' The minus key is rejected whenever the caret is not at the start of the
                    ' text.
                    e.Handled = SelectionStart <> 0 OrElse Text.Contains("")
                Case Keys.NumPad0, Keys.D0
                    If TextLength <> 0 Then
                        当前文本 = Text.Substring(0, SelectionStart) & "" & Text.Substring(SelectionStart)
                        If 当前文本.StartsWith("") OrElse 当前文本.StartsWith("") Then
                            e.Handled = True
                        End If
                    End If
                Case Keys.Enter
                    允许按下 = True
                    Try
                        ' For example, "250" with a maximum of 100 becomes "100". Text that cannot
                        ' be converted throws, which skips clamping, but 按回车键 still fires.
                        If CDec(Text) > _最大值 Then
                            Text = CStr(_最大值)
                        End If
                        If CDec(Text) < _最小值 Then
                            Text = CStr(_最小值)
                        End If
                    Catch ex As Exception
                    End Try
                    RaiseEvent 按回车键(Me)
                    e.Handled = True
                Case Keys.Tab
                    允许按下 = True
                    RaiseEvent PressTab(Me, True)
                Case Keys.OemPeriod, Keys.Decimal
                    允许按下 = True
                    ' The point is rejected when the text already holds one or the caret is at the
                    ' start, and the flag copies this so KeyPress also drops it.
                    e.Handled = Text.Contains(".") OrElse SelectionStart = 0 OrElse Text.Substring(SelectionStart - 1, 1) = ""
                    允许按下 = Not e.Handled
                    RaiseEvent PressDot(Me, True)
                Case Else
                    错误 = e.KeyData
                    Key字符串 = 错误.ToString
                    ' KeyData includes modifiers, so "D7" and "NumPad7" pass but "D7, Shift" ends
                    ' in a letter and is blocked.
                    If Key字符串.Length >= 2 AndAlso IsNumeric(Key字符串.Substring(Key字符串.Length - 1, 1)) Then
                        允许按下 = True
                        e.Handled = False
                    Else
                        允许按下 = False
                        e.Handled = True
                    End If
            End Select
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            RaiseEvent 预按键(Me, e)
        End Sub

        Friend Event 预按键(sender As Object, e As KeyEventArgs)
        Public Event 按回车键(sender As DS数字输入框)
        Public Event 按退格键(sender As DS数字输入框)
        Friend Event 按方向键(sender As DS数字输入框, e As KeyEventArgs)

#Region "按TAB后焦点丢失"

        Friend Event PressTab(sender As DS数字输入框, ByRef 删除 As Boolean)

        Friend Event PressDot(sender As DS数字输入框, ByRef 删除 As Boolean)

#End Region

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            Dim tm1 As String = Me.Text
            ' Full-width colons are changed first so they also end up as periods, for example
            ' "12：30" becomes "12.30".
            Do While tm1.Contains("：")
                tm1 = tm1.Replace("：", ":")
            Loop
            Do While tm1.Contains(":")
                tm1 = tm1.Replace(":", ".")
            Loop
            Me.Text = tm1
            MyBase.OnLostFocus(e)
        End Sub
    End Class
End Namespace

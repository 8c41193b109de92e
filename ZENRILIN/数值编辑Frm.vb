' Numeric-entry dialog whose one Boolean flag, set with SetConfirmed and read with IsConfirmed,
' decides whether the KeyDown handler blocks decimal-point keys in the number box.
Imports ZENRILIN

Namespace ZENRILIN
Class 数值编辑Frm

    ''' <summary>
    ''' Backs both IsConfirmed and SetConfirmed; it starts as False, so decimal input is allowed
    ''' until SetConfirmed(True) is called.
    ''' </summary>
    Private _限制整数 As Boolean

    Public Sub New()
        Me.DoubleBuffered = True
        ' 此调用是设计器所必需的。
        InitializeComponent()
    End Sub

    Public Function IsConfirmed() As Boolean
        Return _限制整数
    End Function

    Public Sub SetConfirmed(value As Boolean)
        _限制整数 = value
    End Sub

    Private Sub 数值编辑Frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.TopMost = True
        神扩展.神扩展.设置对话按钮(Me, Me.Button2, Me.Button1, Nothing)
    End Sub

    Private Sub 数值编辑Frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs in Shown rather than Load, once the form is visible, so the caret lands in the
        ' number box and typing goes there first.
        Me.NumericUpDown1.Focus()
        Me.NumericUpDown1.Select()
        神扩展.神扩展.设置鼠标拖动(Me, True, True, New Type() {GetType(Button), GetType(NumericUpDown)}, Nothing)
    End Sub

    Private Sub 数值编辑Frm_限制整数(sender As Object, e As KeyEventArgs) Handles NumericUpDown1.KeyDown
        Dim kvs As Keys = e.KeyCode

        ' When the flag is set, keypad and main-keyboard decimal-point presses and IME ProcessKey presses are
        ' swallowed before they reach the box.
        If IsConfirmed() AndAlso (kvs = Keys.Decimal OrElse kvs = Keys.OemPeriod OrElse kvs = Keys.ProcessKey) Then
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

End Class
End Namespace

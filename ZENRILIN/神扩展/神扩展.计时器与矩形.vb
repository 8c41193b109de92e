' Provides four helpers that share no state: a numeric-entry dialog routine, a name/value request
' parameter, a stopwatch-based timer and a rectangle wrapper. The dialog routine checks that the
' bounds are not inverted, clamps the default into range, shows 数值编辑Frm modally and keeps the
' entered number only when the user confirms. 请求参数 turns into a name=value text with both parts
' passed through Url编码, and can be built from a two-element array or parsed from such text. 矩形
' keeps everything in one Rectangle, and its edge setters move the box instead of resizing it.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Linq.Expressions

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展

        Partial Public Class 数值编辑器

            Private Function ShowEditorCore(Optional ByVal 宿主 As IWin32Window = Nothing) As DialogResult
                ' Throws when the range is inverted; equal bounds pass and leave a single allowed
                ' value.
                If Me.最小值 > Me.最大值 Then
                    Throw New Exception("最小值大于最大值")
                End If
                If Me.最大值 < Me.最小值 Then
                    Throw New Exception("最大值小于最小值")
                End If
                Dim k As 数值编辑Frm
                k = New 数值编辑Frm
                k.Text = Me.说明
                ' Minimum is set before Maximum, and the range has already been checked, so the
                ' final pair matches 最小值 and 最大值 even if NumericUpDown briefly shifts the other
                ' bound while one of them crosses it.
                k.NumericUpDown1.Minimum = CDec(Me.最小值)
                k.NumericUpDown1.Maximum = CDec(Me.最大值)
                Dim g As Decimal
                g = Me.默认输入值
                ' Clamps the default into range so that assigning Value cannot fall outside the
                ' bounds, which NumericUpDown rejects with an exception; for example, with minimum
                ' 0, maximum 10 and default 15, the box starts at 10.
                If g < Me.最小值 Then
                    g = CDec(Me.最小值)
                End If
                If g > Me.最大值 Then
                    g = CDec(Me.最大值)
                End If
                k.NumericUpDown1.Value = g
                ' Argument 0 is the caption, or "数值" when 说明 is Nothing; arguments 1 and 3 are
                ' line breaks, 2 is the maximum and 4 is the minimum.
                k.Label1.Text = String.Format("{1}：{2}{0}{3}：{4}", If(Me.说明 Is Nothing, "数值", Me.说明), vbCrLf, Me.最大值, vbCrLf, Me.最小值)
                Dim r As DialogResult
                If 宿主 IsNot Nothing Then
                    r = k.ShowDialog(宿主)
                Else
                    r = k.ShowDialog()
                End If
                ' 编辑后的数值 changes only on OK, so a cancelled dialog leaves the previous result in
                ' place.
                If r = DialogResult.OK Then
                    编辑后的数值 = k.NumericUpDown1.Value
                End If
                ' The form is disposed only after its value has been read, because a form shown
                ' with ShowDialog is not disposed when it closes.
                k.Dispose()
                Return r
            End Function

            ''' <summary>
            ''' ShowDialog and 显示编辑器 are two names for the same routine.
            ''' </summary>
            Public Function ShowDialog(Optional ByVal 宿主 As IWin32Window = Nothing) As DialogResult
                Return Me.ShowEditorCore(宿主)
            End Function

            Public Function 显示编辑器(Optional ByVal 宿主 As IWin32Window = Nothing) As DialogResult
                Return Me.ShowEditorCore(宿主)
            End Function

        End Class

        ''' <summary>
        ''' 请求参数
        ''' </summary>
        <Serializable> Partial Public NotInheritable Class 请求参数
            Private _Name As String
            ''' <summary>
            ''' 参数名称
            ''' </summary>
            Public Property 名称 As String
                Get
                    Return Me._Name
                End Get
                Set(value As String)
                    Me._Name = value
                End Set
            End Property
            Private _Value As String
            ''' <summary>
            ''' 参数值
            ''' </summary>
            Public Property 值 As String
                Get
                    Return Me._Value
                End Get
                Set(value As String)
                    Me._Value = value
                End Set
            End Property
            ''' <summary>
            ''' With no name the bare value is returned unencoded; otherwise the result has the form
            ''' name=value, with both parts passed through Url编码.
            ''' </summary>
            Public Overrides Function ToString() As String
                Dim ls字符串值 As String
                If Me._Name Is Nothing Then
                    ls字符串值 = Me._Value.ToString
                Else
                    ls字符串值 = String.Format("{0}={1}", Me._Name.Url编码, Me._Value.Url编码)
                End If
                Return ls字符串值
            End Function
            ''' <summary>
            ''' Only an array of exactly two elements converts, the first becoming the name and the
            ''' second the value through CStr; any other length yields Nothing.
            ''' </summary>
            Public Shared Widening Operator CType(ByVal obj As Object()) As 请求参数
                If obj.Length = 2 Then
                    Return New 请求参数(CStr(obj(0)), CStr(obj(1)))
                End If
                Return Nothing
            End Operator
            ''' <summary>
            ''' Nothing gives a parameter whose name and value are both Nothing; text without "="
            ''' becomes a value with no name.
            ''' </summary>
            Public Shared Widening Operator CType(ByVal Source As String) As 请求参数
                If Source Is Nothing Then
                    Return New 请求参数(Nothing, Nothing)
                End If
                Dim ls名称 As String
                Dim ls值 As String
                If Source.Contains("=") = False Then
                    Return New 请求参数(Nothing, Source)
                Else
                    ' The text is split at the first "=", so "k=v=w" gives the name "k" and the
                    ' value "v=w", and each part is passed through Url解码.
                    ls名称 = Source.Substring(0, Source.IndexOf("=")).Url解码
                    ls值 = Source.Substring(Source.IndexOf("=") + 1).Url解码
                    Return New 请求参数(ls名称, ls值)
                End If
            End Operator
        End Class

        ''' <summary>
        ''' 计时器
        ''' </summary>
        Public Class 计时器
            ''' <summary>
            ''' Each constructor creates this Stopwatch, so it is never Nothing. Every member
            ''' forwards to it.
            ''' </summary>
            Private ReadOnly _stopwatch As Stopwatch
            ''' <summary>
            ''' 创建实例
            ''' </summary>
            Public Sub New()
                MyBase.New()
                Me._stopwatch = New Stopwatch
            End Sub
            ''' <summary>
            ''' 创建实例
            ''' </summary>
            ''' <param name="开始计时">是否自动开始计时</param>
            Public Sub New(ByVal 开始计时 As Boolean)
                MyBase.New()
                Me._stopwatch = New Stopwatch
                ' Passing True starts counting at once; otherwise nothing is counted until 开始计时 is
                ' called.
                If 开始计时 Then
                    Me._stopwatch.Start()
                End If
            End Sub
            ''' <summary>
            ''' 开始计时
            ''' </summary>
            Public Sub 开始计时()
                Me._stopwatch.Start()
            End Sub
            ''' <summary>
            ''' 停止计时
            ''' </summary>
            Public Sub 停止计时()
                Me._stopwatch.Stop()
            End Sub
            ''' <summary>
            ''' 重置为零
            ''' </summary>
            Public Sub 重置为零()
                ' Reset stops the watch and zeroes it, whereas 重新计时 zeroes it and keeps it
                ' running.
                Me._stopwatch.Reset()
            End Sub
            ''' <summary>
            ''' 重新计时,从头开始计
            ''' </summary>
            Public Sub 重新计时()
                Me._stopwatch.Restart()
            End Sub
            ''' <summary>
            ''' 总毫秒数
            ''' </summary>
            Public Function 总毫秒数() As Long
                ' Gives whole milliseconds, and the value keeps growing while the watch is
                ' running.
                Return Me._stopwatch.ElapsedMilliseconds
            End Function
            ''' <summary>
            ''' 计时结果
            ''' </summary>
            Public Function 计时结果() As String
                ' Uses the default TimeSpan format; for example, 1.5 seconds reads
                ' "00:00:01.5000000".
                Return Me._stopwatch.Elapsed.ToString
            End Function
        End Class

        ''' <summary>
        ''' 提供有关矩形的字段和属性
        ''' </summary>
        Partial Public Structure 矩形
            ''' <summary>
            ''' All state lives in this one Rectangle. Because 矩形 is a structure, a copy changes
            ''' only its own bounds.
            ''' </summary>
            Private _bounds As Rectangle
            ''' <summary>
            ''' 创建矩形
            ''' </summary>
            Public Sub New(ByVal 左边 As Integer, ByVal 上边 As Integer, ByVal 宽度 As Integer, ByVal 高度 As Integer)
                _bounds = New Rectangle(左边, 上边, 宽度, 高度)
            End Sub
            ''' <summary>
            ''' 表示左边
            ''' </summary>
            Public Property 左边() As Integer
                Get
                    Return _bounds.Left
                End Get
                Set(ByVal Value As Integer)
                    ' Moving the left edge keeps the width, so the right edge moves by the same
                    ' amount.
                    _bounds.X = Value
                End Set
            End Property
            ''' <summary>
            ''' 表示右边
            ''' </summary>
            Public Property 右边() As Integer
                Get
                    Return _bounds.Right
                End Get
                Set(ByVal Value As Integer)
                    ' Keeps the width and moves the box: with width 10, setting 右边 to 50 puts X at
                    ' 40.
                    _bounds.X = Value - _bounds.Width
                End Set
            End Property
            ''' <summary>
            ''' 表示上边
            ''' </summary>
            Public Property 上边() As Integer
                Get
                    Return _bounds.Top
                End Get
                Set(ByVal Value As Integer)
                    _bounds.Y = Value
                End Set
            End Property
            ''' <summary>
            ''' 表示底端
            ''' </summary>
            Public Property 底边() As Integer
                Get
                    Return _bounds.Bottom
                End Get
                Set(ByVal Value As Integer)
                    ' Keeps the height and moves the box: with height 20, setting 底边 to 100 puts Y
                    ' at 80.
                    _bounds.Y = Value - _bounds.Height
                End Set
            End Property
            ''' <summary>
            ''' 宽度
            ''' </summary>
            Public Property 宽度() As Integer
                Get
                    Return Me._bounds.Width
                End Get
                Set(ByVal Value As Integer)
                    ' Changing the width keeps the left edge fixed, so only 右边 changes.
                    Me._bounds.Width = Value
                End Set
            End Property
            ''' <summary>
            ''' 高度
            ''' </summary>
            Public Property 高度() As Integer
                Get
                    Return Me._bounds.Height
                End Get
                Set(ByVal Value As Integer)
                    Me._bounds.Height = Value
                End Set
            End Property
            ''' <summary>
            ''' 大小
            ''' </summary>
            Public Property 大小() As 尺寸
                Get
                    Return Me._bounds.Size
                End Get
                Set(ByVal Value As 尺寸)
                    ' Keeps the position and takes the new width and height from the 尺寸 value.
                    Me._bounds = New Rectangle(Me._bounds.X, Me._bounds.Y, Value.宽度, Value.高度)
                End Set
            End Property
            ''' <summary>
            ''' X坐标
            ''' </summary>
            Public Property X() As Integer
                Get
                    ' Reads the same coordinate as 左边, since Rectangle.Left equals X.
                    Return _bounds.X
                End Get
                Set(ByVal Value As Integer)
                    _bounds.X = Value
                End Set
            End Property
        End Structure
    End Module

End Namespace

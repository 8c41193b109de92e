' Call holders of CALNONOR and its 变量绑定类 (CALNONOR.事件和状态.vb, .构造和排版.vb, .自适应大小.vb, .变量绑定类.更新.vb); see
' Holders.vb for the form. Nested in the classes, so they reach the private fields and methods
' the calls stand for. README "ZENRILIN: hidden strings and proxy sites" lists the slots whose
' target is a guess.
Imports System.Reflection

Namespace ZENRILIN
    Partial Friend Class CALNONOR

#Region "Fields set and read in the constructor (CALNONOR.事件和状态.vb, .构造和排版.vb)"
        ''' <summary>
        ''' Every holder below has the same shape: one or more shared delegates and an Invoke that
        ''' only calls the delegate it is handed. The slot argument, not the holder, decides what
        ''' runs. SetBinding writes the private _缓存绑定对象 field directly, and BindingObjectGetter
        ''' reads the same field.
        ''' </summary>
        Private NotInheritable Class BindingObjectSetter
            Friend Shared ReadOnly SetBinding As Action(Of CALNONOR, 变量绑定类) = Sub(c, v) c._缓存绑定对象 = v
            Friend Shared Sub Invoke(c As CALNONOR, v As 变量绑定类, slot As Action(Of CALNONOR, 变量绑定类))
                slot(c, v)
            End Sub
        End Class

        Private NotInheritable Class BindingObjectGetter
            ''' <summary>
            ''' Returns Nothing until a binding object has been stored, because the field holds a
            ''' class type.
            ''' </summary>
            Friend Shared ReadOnly GetBinding As Func(Of CALNONOR, 变量绑定类) = Function(c) c._缓存绑定对象
            Friend Shared Function Invoke(c As CALNONOR, slot As Func(Of CALNONOR, 变量绑定类)) As 变量绑定类
                Return slot(c)
            End Function
        End Class

        Private NotInheritable Class RendererSetter
            ''' <summary>
            ''' Assigns the 彩色文字图像 to DSL. RendererGetter reads the same member back, so a caller
            ''' gets whatever object DSL holds at that moment.
            ''' </summary>
            Friend Shared ReadOnly SetRenderer As Action(Of CALNONOR, CT图形图像.彩色文字图像) = Sub(c, v) c.DSL = v
            Friend Shared Sub Invoke(c As CALNONOR, v As CT图形图像.彩色文字图像, slot As Action(Of CALNONOR, CT图形图像.彩色文字图像))
                slot(c, v)
            End Sub
        End Class

        Private NotInheritable Class RendererGetter
            Friend Shared ReadOnly GetRenderer As Func(Of CALNONOR, CT图形图像.彩色文字图像) = Function(c) c.DSL
            Friend Shared Function Invoke(c As CALNONOR, slot As Func(Of CALNONOR, CT图形图像.彩色文字图像)) As CT图形图像.彩色文字图像
                Return slot(c)
            End Function
        End Class

        Private NotInheritable Class CropMarginSetter
            ''' <summary>
            ''' Writes the 图形图像.切割边距 value into _边距. Because Invoke only calls its slot, passing
            ''' another Action of the same shape would write somewhere else.
            ''' </summary>
            Friend Shared ReadOnly SetMargin As Action(Of CALNONOR, 图形图像.切割边距) = Sub(c, v) c._边距 = v
            Friend Shared Sub Invoke(c As CALNONOR, v As 图形图像.切割边距, slot As Action(Of CALNONOR, 图形图像.切割边距))
                slot(c, v)
            End Sub
        End Class

        Private NotInheritable Class InnerPaddingSetter
            ''' <summary>
            ''' Sets _内部边距, which InnerPaddingHeightReader later sums as Top plus Bottom.
            ''' </summary>
            Friend Shared ReadOnly SetInnerPadding As Action(Of CALNONOR, 内部边距) = Sub(c, v) c._内部边距 = v
            Friend Shared Sub Invoke(c As CALNONOR, v As 内部边距, slot As Action(Of CALNONOR, 内部边距))
                slot(c, v)
            End Sub
        End Class

        Private NotInheritable Class VariablesSetter
            ''' <summary>
            ''' Replaces 变量集 as a whole rather than merging into it; VariablesGetter returns that
            ''' same member.
            ''' </summary>
            Friend Shared ReadOnly SetVariables As Action(Of CALNONOR, 变量集合) = Sub(c, v) c.变量集 = v
            Friend Shared Sub Invoke(c As CALNONOR, v As 变量集合, slot As Action(Of CALNONOR, 变量集合))
                slot(c, v)
            End Sub
        End Class

        Private NotInheritable Class VariablesGetter
            Friend Shared ReadOnly GetVariables As Func(Of CALNONOR, 变量集合) = Function(c) c.变量集
            Friend Shared Function Invoke(c As CALNONOR, slot As Func(Of CALNONOR, 变量集合)) As 变量集合
                Return slot(c)
            End Function
        End Class

        ''' <summary>Sets the control's _linkText (next to _borderColor in the constructor, as the fields stand), or adds a variable of that name to a 变量集合.</summary>
        Private NotInheritable Class StringSetter
            ''' <summary>
            ''' Both slots share the Action(Of Object, String) shape, so the first argument must
            ''' match the slot: a CALNONOR for SetLinkText and a 变量集合 for AddVariable. Any other
            ''' type makes DirectCast throw InvalidCastException.
            ''' </summary>
            Friend Shared ReadOnly SetLinkText As Action(Of Object, String) = Sub(c, s) DirectCast(c, CALNONOR)._linkText = s
            ''' <summary>
            ''' Adds through 变量集合.Add, so how a duplicate name is treated depends on that
            ''' collection.
            ''' </summary>
            Friend Shared ReadOnly AddVariable As Action(Of Object, String) = Sub(v, s) DirectCast(v, 变量集合).Add(s)
            Friend Shared Sub Invoke(o As Object, s As String, slot As Action(Of Object, String))
                slot(o, s)
            End Sub
        End Class

        ''' <summary>变量集合.Item(名称): the variable of that name, or Nothing.</summary>
        Private NotInheritable Class VariableFinder
            ''' <summary>
            ''' Uses the collection's default indexer with the name as the key.
            ''' </summary>
            Friend Shared ReadOnly ByName As Func(Of 变量集合, String, 变量) = Function(v, s) v(s)
            Friend Shared Function Invoke(v As 变量集合, s As String, slot As Func(Of 变量集合, String, 变量)) As 变量
                Return slot(v, s)
            End Function
        End Class

        ''' <summary>Color.FromArgb(r, g, b).</summary>
        Private NotInheritable Class ColorMaker
            ''' <summary>
            ''' Bound to the three-argument Color.FromArgb overload, so alpha is always 255; for
            ''' example (255, 0, 0) gives opaque red. A component outside 0 to 255 throws
            ''' ArgumentException.
            ''' </summary>
            Friend Shared ReadOnly FromArgb As Func(Of Integer, Integer, Integer, Color) = AddressOf Color.FromArgb
            Friend Shared Function Invoke(r As Integer, g As Integer, b As Integer, slot As Func(Of Integer, Integer, Integer, Color)) As Color
                Return slot(r, g, b)
            End Function
        End Class

        ''' <summary>The colour of a link not yet visited: Color.Blue (a guess).</summary>
        Private NotInheritable Class LinkColorProvider
            ''' <summary>
            ''' Returns Color.Blue every time and reads no state of the control.
            ''' </summary>
            Friend Shared ReadOnly Blue As Func(Of Color) = Function() Color.Blue
            Friend Shared Function Invoke(slot As Func(Of Color)) As Color
                Return slot()
            End Function
        End Class

        ''' <summary>Boolean settings: the control's _isDrawing (after _linkText, as the fields stand), a thread's IsBackground.</summary>
        Private NotInheritable Class FlagSetter
            ''' <summary>
            ''' As with StringSetter, the object must be a CALNONOR for SetIsDrawing and a Thread
            ''' for SetIsBackground, or DirectCast throws.
            ''' </summary>
            Friend Shared ReadOnly SetIsDrawing As Action(Of Object, Boolean) = Sub(c, v) DirectCast(c, CALNONOR)._isDrawing = v
            ''' <summary>
            ''' IsBackground has to be set before StartupCalls.StartThread runs. A background thread
            ''' does not keep the process alive once all foreground threads have ended.
            ''' </summary>
            Friend Shared ReadOnly SetIsBackground As Action(Of Object, Boolean) = Sub(t, v) DirectCast(t, Threading.Thread).IsBackground = v
            Friend Shared Sub Invoke(o As Object, v As Boolean, slot As Action(Of Object, Boolean))
                slot(o, v)
            End Sub
        End Class

        ''' <summary>InitializeComponent of the control; Start of a thread.</summary>
        Private NotInheritable Class StartupCalls
            Friend Shared ReadOnly InitializeComponent As Action(Of Object) = Sub(c) DirectCast(c, CALNONOR).InitializeComponent()
            ''' <summary>
            ''' Thread.Start throws ThreadStateException if the thread was already started, so this
            ''' slot can run only once for each thread, after SetIsBackground.
            ''' </summary>
            Friend Shared ReadOnly StartThread As Action(Of Object) = Sub(t) DirectCast(t, Threading.Thread).Start()
            Friend Shared Sub Invoke(o As Object, slot As Action(Of Object))
                slot(o)
            End Sub
        End Class

        ''' <summary>The control's font: the underline style is taken from it, the text is measured with it.</summary>
        Private NotInheritable Class ControlFontReader
            ''' <summary>
            ''' Reads Control.Font, which falls back to the parent's font when the control has none
            ''' of its own.
            ''' </summary>
            Friend Shared ReadOnly GetFont As Func(Of CALNONOR, Font) = Function(c) c.Font
            Friend Shared Function Invoke(c As CALNONOR, slot As Func(Of CALNONOR, Font)) As Font
                Return slot(c)
            End Function
        End Class

        ''' <summary>The underline style taken from the control's font: can't be told, gives the enum's first value.</summary>
        Private NotInheritable Class UnderlineStyleReader
            ''' <summary>
            ''' Ignores the font it is given and answers 始终显示 every time, so the font's own
            ''' underline setting never changes the result.
            ''' </summary>
            Friend Shared ReadOnly FromFont As Func(Of Font, CT图形图像.彩色文字图像._下划线) = Function(f) CT图形图像.彩色文字图像._下划线.始终显示
            Friend Shared Function Invoke(f As Font, slot As Func(Of Font, CT图形图像.彩色文字图像._下划线)) As CT图形图像.彩色文字图像._下划线
                Return slot(f)
            End Function
        End Class
#End Region

#Region "Marked pieces of the text (CALNONOR.构造和排版.vb)"
        ''' <summary>
        ''' The pieces of a text between a start and an end mark, marks left out (or kept when
        ''' asked); an empty mark finds nothing.
        ''' </summary>
        Private NotInheritable Class MarkedPieceFinder
            ''' <summary>
            ''' Scans from left to right with ordinal comparison. Each start mark is paired with the
            ''' first end mark after it, and the next search begins after that end mark, so pieces
            ''' never overlap and nesting is not tracked. For example, "a[x]b[y]" with "[" and "]"
            ''' gives {"x", "y"}, or {"[x]", "[y]"} when keepMarks is True.
            ''' </summary>
            Friend Shared ReadOnly Between As Func(Of String, String, String, String, Boolean, String()) =
                Function(text, startMark, endMark, unused, keepMarks)
                    Dim found As New List(Of String)
                    ' A null or empty text or mark returns an empty array, never Nothing.
                    If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(startMark) OrElse String.IsNullOrEmpty(endMark) Then Return found.ToArray()
                    Dim at As Integer = text.IndexOf(startMark, StringComparison.Ordinal)
                    Do While at >= 0
                        ' The end search starts after the start mark, so identical marks still
                        ' pair up. Tracing "|a|b|" with "|" for both: start 0, end 2, piece "a";
                        ' the next start is 4 and no end follows it, so the result is just {"a"}.
                        Dim close As Integer = text.IndexOf(endMark, at + startMark.Length, StringComparison.Ordinal)
                        ' A start mark with no end mark after it stops the scan, and the text
                        ' after it is dropped.
                        If close < 0 Then Exit Do
                        ' With the marks kept, the piece runs from the start mark through the last
                        ' character of the end mark. Otherwise it is the text between them, which
                        ' is "" when the marks are adjacent, as in "[]".
                        found.Add(If(keepMarks, text.Substring(at, close + endMark.Length - at), text.Substring(at + startMark.Length, close - at - startMark.Length)))
                        at = text.IndexOf(startMark, close + endMark.Length, StringComparison.Ordinal)
                    Loop
                    Return found.ToArray()
                End Function
            ''' <summary>
            ''' Passes all five arguments through to the slot unchanged and in the same order.
            ''' </summary>
            Friend Shared Function Invoke(text As String, startMark As String, endMark As String, other As String, keepMarks As Boolean, slot As Func(Of String, String, String, String, Boolean, String())) As String()
                Return slot(text, startMark, endMark, other, keepMarks)
            End Function
        End Class

        ''' <summary>神扩展.替换: replaces, ignoring case when asked.</summary>
        Private NotInheritable Class TextReplacer
            ''' <summary>
            ''' Bound to 神扩展.替换. The argument order is source text, text to find, replacement, and
            ''' the ignore-case flag.
            ''' </summary>
            Friend Shared ReadOnly Replace As Func(Of String, String, String, Boolean, String) = AddressOf 神扩展.神扩展.替换
            Friend Shared Function Invoke(s As String, find As String, replacement As String, ignoreCase As Boolean, slot As Func(Of String, String, String, Boolean, String)) As String
                Return slot(s, find, replacement, ignoreCase)
            End Function
        End Class

        ''' <summary>String.Concat of two texts.</summary>
        Private NotInheritable Class StringConcatenator
            ''' <summary>
            ''' Bound to the two-string String.Concat overload, which treats a Nothing argument as
            ''' an empty string.
            ''' </summary>
            Friend Shared ReadOnly Concat As Func(Of String, String, String) = AddressOf String.Concat
            Friend Shared Function Invoke(a As String, b As String, slot As Func(Of String, String, String)) As String
                Return slot(a, b)
            End Function
        End Class

        ''' <summary>String.Format with two arguments.</summary>
        Private NotInheritable Class StringFormatter
            ''' <summary>
            ''' Bound to String.Format(String, Object, Object), so the format can use {0} and {1};
            ''' any higher index throws FormatException.
            ''' </summary>
            Friend Shared ReadOnly Format As Func(Of String, Object, Object, String) = AddressOf String.Format
            Friend Shared Function Invoke(format As String, a As Object, b As Object, slot As Func(Of String, Object, Object, String)) As String
                Return slot(format, a, b)
            End Function
        End Class
#End Region

#Region "Text, state and layout of the control (CALNONOR.自适应大小.vb)"
        ''' <summary>Whether the control has its window handle (a guess).</summary>
        Private NotInheritable Class ControlStateChecker
            ''' <summary>
            ''' IsHandleCreated is False before the window handle exists and after it is destroyed.
            ''' Callers can check it before work that needs the handle.
            ''' </summary>
            Friend Shared ReadOnly IsHandleCreated As Func(Of CALNONOR, Boolean) = Function(c) c.IsHandleCreated
            Friend Shared Function Invoke(c As CALNONOR, slot As Func(Of CALNONOR, Boolean)) As Boolean
                Return slot(c)
            End Function
        End Class

        ''' <summary>Whether the control has the focus.</summary>
        Private NotInheritable Class ControlFocusChecker
            ''' <summary>
            ''' Focused is True only when this control itself has the input focus; a focused child
            ''' control does not count.
            ''' </summary>
            Friend Shared ReadOnly Focused As Func(Of CALNONOR, Boolean) = Function(c) c.Focused
            Friend Shared Function Invoke(c As CALNONOR, slot As Func(Of CALNONOR, Boolean)) As Boolean
                Return slot(c)
            End Function
        End Class

        ''' <summary>The control's Text, or the display text of its 彩色文字图像.</summary>
        Private NotInheritable Class TextProvider
            ''' <summary>
            ''' The argument must be a Control for ControlText and a 彩色文字图像 for DisplayText, or
            ''' DirectCast throws InvalidCastException.
            ''' </summary>
            Friend Shared ReadOnly ControlText As Func(Of Object, String) = Function(c) DirectCast(c, Control).Text
            Friend Shared ReadOnly DisplayText As Func(Of Object, String) = Function(i) DirectCast(i, CT图形图像.彩色文字图像).显示文本
            Friend Shared Function Invoke(o As Object, slot As Func(Of Object, String)) As String
                Return slot(o)
            End Function
        End Class

        ''' <summary>HandleLinkClick: stores the pointer position and repaints.</summary>
        Private NotInheritable Class LinkClickHandler
            ''' <summary>
            ''' Passes the point straight to HandleLinkClick without changing its coordinates.
            ''' </summary>
            Friend Shared ReadOnly HandleLinkClick As Action(Of CALNONOR, Point) = Sub(c, p) c.HandleLinkClick(p)
            Friend Shared Sub Invoke(c As CALNONOR, p As Point, slot As Action(Of CALNONOR, Point))
                slot(c, p)
            End Sub
        End Class

        ''' <summary>MaximumSize, MinimumSize or Size of the control.</summary>
        Private NotInheritable Class ControlSizeSetter
            ''' <summary>
            ''' Size is kept within MinimumSize and MaximumSize, so set the limits before Size. For
            ''' example, with a MaximumSize of 100×50, setting Size to 200×80 gives 100×50. A zero
            ''' in MaximumSize means there is no limit on that axis.
            ''' </summary>
            Friend Shared ReadOnly SetMaximumSize As Action(Of CALNONOR, Size) = Sub(c, s) c.MaximumSize = s
            Friend Shared ReadOnly SetMinimumSize As Action(Of CALNONOR, Size) = Sub(c, s) c.MinimumSize = s
            Friend Shared ReadOnly SetSize As Action(Of CALNONOR, Size) = Sub(c, s) c.Size = s
            Friend Shared Sub Invoke(c As CALNONOR, s As Size, slot As Action(Of CALNONOR, Size))
                slot(c, s)
            End Sub
        End Class

        Private NotInheritable Class ControlSizeProvider
            ''' <summary>
            ''' Size is a structure, so this returns a copy, and changing the copy does not resize
            ''' the control.
            ''' </summary>
            Friend Shared ReadOnly GetSize As Func(Of CALNONOR, Size) = Function(c) c.Size
            Friend Shared Function Invoke(c As CALNONOR, slot As Func(Of CALNONOR, Size)) As Size
                Return slot(c)
            End Function
        End Class

        Private NotInheritable Class ControlInvalidator
            ''' <summary>
            ''' Invalidate only queues a repaint for the next paint message, while ControlRefresher
            ''' repaints at once.
            ''' </summary>
            Friend Shared ReadOnly Invalidate As Action(Of CALNONOR) = Sub(c) c.Invalidate()
            Friend Shared Sub Invoke(c As CALNONOR, slot As Action(Of CALNONOR))
                slot(c)
            End Sub
        End Class

        Private NotInheritable Class ControlRefresher
            ''' <summary>
            ''' Refresh invalidates the control and its children and then repaints them right away.
            ''' </summary>
            Friend Shared ReadOnly Refresh As Action(Of CALNONOR) = Sub(c) c.Refresh()
            Friend Shared Sub Invoke(c As CALNONOR, slot As Action(Of CALNONOR))
                slot(c)
            End Sub
        End Class

        ''' <summary>Length of a text.</summary>
        Private NotInheritable Class TextLengthReader
            ''' <summary>
            ''' Len of CStr gives 0 for Nothing instead of throwing, and converts a non-string
            ''' first; for example, the Integer 123 gives 3.
            ''' </summary>
            Friend Shared ReadOnly TextLength As Func(Of Object, Integer) = Function(s) Len(CStr(s))
            Friend Shared Function Invoke(s As Object, slot As Func(Of Object, Integer)) As Integer
                Return slot(s)
            End Function
        End Class

        ''' <summary>CT图形图像.MeasureTextSize(text, font, width).</summary>
        Private NotInheritable Class TextMeasurer
            ''' <summary>
            ''' Forwards to CT图形图像.MeasureTextSize with the text, font and width in that order.
            ''' </summary>
            Friend Shared ReadOnly MeasureTextSize As Func(Of String, Font, Integer, Size) = Function(s, f, w) CT图形图像.MeasureTextSize(s, f, w)
            Friend Shared Function Invoke(s As String, f As Font, w As Integer, slot As Func(Of String, Font, Integer, Size)) As Size
                Return slot(s, f, w)
            End Function
        End Class

        ''' <summary>Size.Add.</summary>
        Private NotInheritable Class SizeCalculator
            ''' <summary>
            ''' Adds width to width and height to height; for example, 100×20 plus 6×4 gives 106×24.
            ''' </summary>
            Friend Shared ReadOnly Add As Func(Of Size, Size, Size) = AddressOf Size.Add
            Friend Shared Function Invoke(a As Size, b As Size, slot As Func(Of Size, Size, Size)) As Size
                Return slot(a, b)
            End Function
        End Class

        ''' <summary>X or Y of a point.</summary>
        Private NotInheritable Class PointCoordinateReader
            ''' <summary>
            ''' Both slots take the Point by value and read one coordinate, and the caller picks the
            ''' axis by the slot it passes.
            ''' </summary>
            Friend Shared ReadOnly X As Func(Of Point, Integer) = Function(p) p.X
            Friend Shared ReadOnly Y As Func(Of Point, Integer) = Function(p) p.Y
            Friend Shared Function Invoke(p As Point, slot As Func(Of Point, Integer)) As Integer
                Return slot(p)
            End Function
        End Class

        ''' <summary>Top plus bottom of the control's inner margin (内部边距; a guess for both slots).</summary>
        Private NotInheritable Class InnerPaddingHeightReader
            ''' <summary>
            ''' Sums the vertical parts of _内部边距; for example, Top 3 and Bottom 5 give 8.
            ''' </summary>
            Friend Shared ReadOnly TopPlusBottom As Func(Of CALNONOR, Integer) = Function(c) c._内部边距.Top + c._内部边距.Bottom
            Friend Shared Function Invoke(c As CALNONOR, slot As Func(Of CALNONOR, Integer)) As Integer
                Return slot(c)
            End Function
        End Class

        ''' <summary>The control's Height (a guess).</summary>
        Private NotInheritable Class ControlHeightSetter
            ''' <summary>
            ''' Like Size, the new Height is held within MinimumSize and MaximumSize.
            ''' </summary>
            Friend Shared ReadOnly SetHeight As Action(Of CALNONOR, Integer) = Sub(c, h) c.Height = h
            Friend Shared Sub Invoke(c As CALNONOR, h As Integer, slot As Action(Of CALNONOR, Integer))
                slot(c, h)
            End Sub
        End Class

        ''' <summary>Selection state: can't be told from the callers, so it does nothing.</summary>
        Private NotInheritable Class SelectionStateSetter
            ''' <summary>
            ''' This slot ignores both arguments. It pairs with SelectionStateReader, which always
            ''' returns Nothing, so a value set here cannot be read back.
            ''' </summary>
            Friend Shared ReadOnly SetState As Action(Of CALNONOR, Object) = Sub(c, v)
                                                                               End Sub
            Friend Shared Sub Invoke(c As CALNONOR, v As Object, slot As Action(Of CALNONOR, Object))
                slot(c, v)
            End Sub
        End Class

        Private NotInheritable Class SelectionStateReader
            Friend Shared ReadOnly GetState As Func(Of CALNONOR, Object) = Function(c) Nothing
            Friend Shared Function Invoke(c As CALNONOR, slot As Func(Of CALNONOR, Object)) As Object
                Return slot(c)
            End Function
        End Class
#End Region

        Partial Public NotInheritable Class 变量绑定类

#Region "The binding list (CALNONOR.变量绑定类.更新.vb)"
            ''' <summary>The CollectionBase list that holds the bindings.</summary>
            Private NotInheritable Class BindingListReader
                ''' <summary>
                ''' ListCounter, ListItemReader, ListAdder and ListClearer all work on the IList
                ''' this returns.
                ''' </summary>
                Friend Shared ReadOnly GetList As Func(Of 变量绑定类, IList) = Function(b) b.List
                Friend Shared Function Run(b As 变量绑定类, slot As Func(Of 变量绑定类, IList)) As IList
                    Return slot(b)
                End Function
            End Class

            Private NotInheritable Class ListCounter
                Friend Shared ReadOnly Count As Func(Of IList, Integer) = Function(l) l.Count
                Friend Shared Function Run(l As IList, slot As Func(Of IList, Integer)) As Integer
                    Return slot(l)
                End Function
            End Class

            Private NotInheritable Class ListItemReader
                ''' <summary>
                ''' Valid indexes run from 0 to Count - 1; CollectionBase's list throws
                ''' ArgumentOutOfRangeException for any index outside that range.
                ''' </summary>
                Friend Shared ReadOnly GetItem As Func(Of IList, Integer, Object) = Function(l, i) l(i)
                Friend Shared Function Run(l As IList, i As Integer, slot As Func(Of IList, Integer, Object)) As Object
                    Return slot(l, i)
                End Function
            End Class

            Private NotInheritable Class ListAdder
                ''' <summary>
                ''' The slot accepts only Value items. Adding through CollectionBase.List runs its
                ''' OnValidate and OnInsert hooks.
                ''' </summary>
                Friend Shared ReadOnly Add As Action(Of IList, Value) = Sub(l, v) l.Add(v)
                Friend Shared Sub Run(l As IList, v As Value, slot As Action(Of IList, Value))
                    slot(l, v)
                End Sub
            End Class

            Private NotInheritable Class ListClearer
                ''' <summary>
                ''' Clearing through CollectionBase.List runs its OnClear and OnClearComplete hooks.
                ''' </summary>
                Friend Shared ReadOnly Clear As Action(Of IList) = Sub(l) l.Clear()
                Friend Shared Sub Run(l As IList, slot As Action(Of IList))
                    slot(l)
                End Sub
            End Class

            ''' <summary>HasValues of the bindings, IsHandleCreated of the host control, SyncFromMember of a binding.</summary>
            Private NotInheritable Class BindingStateChecker
                ''' <summary>
                ''' The argument must match the chosen slot: a 变量绑定类 for HasValues, a Control for
                ''' IsHandleCreated, or a Value for SyncFromMember. Any other type makes DirectCast
                ''' throw.
                ''' </summary>
                Friend Shared ReadOnly HasValues As Func(Of Object, Boolean) = Function(b) DirectCast(b, 变量绑定类).HasValues()
                Friend Shared ReadOnly IsHandleCreated As Func(Of Object, Boolean) = Function(c) DirectCast(c, Control).IsHandleCreated
                Friend Shared ReadOnly SyncFromMember As Func(Of Object, Boolean) = Function(v) DirectCast(v, Value).SyncFromMember()
                Friend Shared Function Run(o As Object, slot As Func(Of Object, Boolean)) As Boolean
                    Return slot(o)
                End Function
            End Class
#End Region

#Region "Reflection over the bound object (CALNONOR.变量绑定类.更新.vb)"
            ''' <summary>GetType of an object, FieldType of a field, PropertyType of a property.</summary>
            Private NotInheritable Class TypeReader
                ''' <summary>
                ''' GetType on Nothing throws NullReferenceException, so the bound object must be
                ''' set before this slot runs.
                ''' </summary>
                Friend Shared ReadOnly ObjectType As Func(Of Object, Type) = Function(o) o.GetType()
                Friend Shared ReadOnly FieldType As Func(Of Object, Type) = Function(f) DirectCast(f, FieldInfo).FieldType
                Friend Shared ReadOnly PropertyType As Func(Of Object, Type) = Function(p) DirectCast(p, PropertyInfo).PropertyType
                Friend Shared Function Run(o As Object, slot As Func(Of Object, Type)) As Type
                    Return slot(o)
                End Function
            End Class

            Private NotInheritable Class FieldLister
                ''' <summary>
                ''' GetFields returns an empty array unless the flags include Instance or Static and
                ''' also Public or NonPublic.
                ''' </summary>
                Friend Shared ReadOnly GetFields As Func(Of Type, BindingFlags, FieldInfo()) = Function(t, f) t.GetFields(f)
                Friend Shared Function Run(t As Type, f As BindingFlags, slot As Func(Of Type, BindingFlags, FieldInfo())) As FieldInfo()
                    Return slot(t, f)
                End Function
            End Class

            Private NotInheritable Class PropertyLister
                ''' <summary>
                ''' Follows the same flag rule as FieldLister; the order of the returned properties
                ''' is not guaranteed.
                ''' </summary>
                Friend Shared ReadOnly GetProperties As Func(Of Type, BindingFlags, PropertyInfo()) = Function(t, f) t.GetProperties(f)
                Friend Shared Function Run(t As Type, f As BindingFlags, slot As Func(Of Type, BindingFlags, PropertyInfo())) As PropertyInfo()
                    Return slot(t, f)
                End Function
            End Class

            Private NotInheritable Class FieldValueGetter
                ''' <summary>
                ''' For a static field the object may be Nothing. For an instance field, Nothing
                ''' throws TargetException and an object of the wrong type throws ArgumentException.
                ''' </summary>
                Friend Shared ReadOnly GetValue As Func(Of FieldInfo, Object, Object) = Function(f, o) f.GetValue(o)
                Friend Shared Function Run(f As FieldInfo, o As Object, slot As Func(Of FieldInfo, Object, Object)) As Object
                    Return slot(f, o)
                End Function
            End Class

            Private NotInheritable Class PropertyValueGetter
                ''' <summary>
                ''' index is Nothing for ordinary properties and holds the index values for indexed
                ''' ones. An exception thrown by the getter arrives wrapped in
                ''' TargetInvocationException.
                ''' </summary>
                Friend Shared ReadOnly GetValue As Func(Of PropertyInfo, Object, Object(), Object) = Function(p, o, index) p.GetValue(o, index)
                Friend Shared Function Run(p As PropertyInfo, o As Object, index As Object(), slot As Func(Of PropertyInfo, Object, Object(), Object)) As Object
                    Return slot(p, o, index)
                End Function
            End Class

            ''' <summary>Three tests of a member's type: can't be told from the callers, so each answers False.</summary>
            Private NotInheritable Class TypeChecker
                ''' <summary>
                ''' Check02 and Check03 hold the same delegate as Check01, so all three answer False
                ''' for every type, Nothing included.
                ''' </summary>
                Friend Shared ReadOnly Check01 As Func(Of Type, Boolean) = Function(t) False
                Friend Shared ReadOnly Check02 As Func(Of Type, Boolean) = Check01
                Friend Shared ReadOnly Check03 As Func(Of Type, Boolean) = Check01
                Friend Shared Function Run(t As Type, slot As Func(Of Type, Boolean)) As Boolean
                    Return slot(t)
                End Function
            End Class
#End Region

        End Class
    End Class
End Namespace

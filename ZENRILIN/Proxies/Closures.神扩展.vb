' Closure and lambda-cache classes of module 神扩展 that the files name but lack (README
' "ZENRILIN: hidden strings and proxy sites"): the state a method hands to the lambdas it passes
' on, and the shared selector of a generic method.
Imports System.Text.RegularExpressions

Namespace ZENRILIN.神扩展
    Partial Module 神扩展

#Region "Positions of the largest and smallest item (神扩展/神扩展.控件与统计.vb)"
        ''' <summary>Collects the items with their positions.</summary>
        Friend NotInheritable Class IndexedObjectSetter(Of T)
            ''' <summary>
            ''' AddEntry fills this collection one item at a time, passing the position first and
            ''' the item second, so each entry is a position/item pair whose item is 值2.
            ''' </summary>
            Public _entries As DORVAZO.DualValueEntryCollection(Of Integer, T)
            ''' <summary>
            ''' The item arrives as Object and CType casts it to T, so an item that is not a T and
            ''' cannot be converted makes this call throw. The index is handed on exactly as given,
            ''' and this method does not check for repeated positions.
            ''' </summary>
            Friend Sub AddEntry(item As Object, index As Integer)
                _entries.添加(index, CType(item, T))
            End Sub
        End Class

        ''' <summary>
        ''' This class has the same layout as IndexedObjectSetter, with position/item pairs added by
        ''' AddEntry and each Object item cast to T.
        ''' </summary>
        Friend NotInheritable Class MinPositionState(Of T)
            Public _entries As DORVAZO.DualValueEntryCollection(Of Integer, T)
            Friend Sub AddEntry(item As Object, index As Integer)
                _entries.添加(index, CType(item, T))
            End Sub
        End Class

        ''' <summary>
        ''' This is the same form again: AddEntry casts the Object item to T and stores it under its
        ''' index.
        ''' </summary>
        Friend NotInheritable Class KeyedObjectSetter(Of T)
            Public _entries As DORVAZO.DualValueEntryCollection(Of Integer, T)
            Friend Sub AddEntry(item As Object, index As Integer)
                _entries.添加(index, CType(item, T))
            End Sub
        End Class

        ''' <summary>
        ''' This is the same form again: AddEntry casts the Object item to T and stores it under its
        ''' index.
        ''' </summary>
        Friend NotInheritable Class ListObjectSetter(Of T)
            Public _entries As DORVAZO.DualValueEntryCollection(Of Integer, T)
            Friend Sub AddEntry(item As Object, index As Integer)
                _entries.添加(index, CType(item, T))
            End Sub
        End Class

        ''' <summary>
        ''' This is the typed form. AddValue takes the item already as T, so no cast happens here
        ''' and no conversion can fail.
        ''' </summary>
        Friend NotInheritable Class GenericMaxPositionState(Of T)
            Public _entries As DORVAZO.DualValueEntryCollection(Of Integer, T)
            Friend Sub AddValue(item As T, index As Integer)
                _entries.添加(index, item)
            End Sub
        End Class

        ''' <summary>
        ''' This has the same typed form as GenericMaxPositionState, with the index stored first and
        ''' the item second.
        ''' </summary>
        Friend NotInheritable Class GenericMinPositionState(Of T)
            Public _entries As DORVAZO.DualValueEntryCollection(Of Integer, T)
            Friend Sub AddValue(item As T, index As Integer)
                _entries.添加(index, item)
            End Sub
        End Class

        ''' <summary>
        ''' This matches the Generic…PositionState classes, except the field is called indexMap and
        ''' the method AddIndex. The pairs are stored the same way.
        ''' </summary>
        Friend NotInheritable Class GenericMaxPositionPlainState(Of T)
            Public indexMap As DORVAZO.DualValueEntryCollection(Of Integer, T)
            Friend Sub AddIndex(item As T, index As Integer)
                indexMap.添加(index, item)
            End Sub
        End Class

        ''' <summary>
        ''' This matches GenericMaxPositionPlainState, with indexMap filled one AddIndex call at a
        ''' time.
        ''' </summary>
        Friend NotInheritable Class GenericMinPositionPlainState(Of T)
            Public indexMap As DORVAZO.DualValueEntryCollection(Of Integer, T)
            Friend Sub AddIndex(item As T, index As Integer)
                indexMap.添加(index, item)
            End Sub
        End Class

        ''' <summary>The shared selector: the item (值2) of a position/item pair.</summary>
        Friend NotInheritable Class MaxPositionPlainSelectorCache(Of T)
            ''' <summary>
            ''' This shared delegate slot is never assigned inside this class, so it stays Nothing
            ''' until something stores a selector in it.
            ''' </summary>
            Public Shared Converter As Func(Of Object, Object)
            ''' <summary>
            ''' Shared fields of a generic class exist once per closed type, so each T has its own
            ''' Instance and Converter.
            ''' </summary>
            Public Shared ReadOnly Instance As New MaxPositionPlainSelectorCache(Of T)
            Friend Function Read(pair As Object) As Object
                ' 值2 is read late-bound through Object, so a pair without such a member fails at
                ' run time, not at compile time.
                Return pair.值2
            End Function
        End Class

        Friend NotInheritable Class MinPositionPlainSelectorCache(Of T)
            ''' <summary>
            ''' This is the same cache form as MaxPositionPlainSelectorCache, one cachedSelector and
            ''' SelectorTarget per closed type T.
            ''' </summary>
            Public Shared cachedSelector As Func(Of Object, Object)
            Public Shared ReadOnly SelectorTarget As New MinPositionPlainSelectorCache(Of T)
            Friend Function Select2(pair As Object) As Object
                Return pair.值2
            End Function
        End Class

        ''' <summary>
        ''' This is the same cache form, with each closed T having its own shared slot and instance.
        ''' </summary>
        Friend NotInheritable Class GenericMaxPositionPlainSelectorCache(Of T)
            Public Shared cachedSelector As Func(Of Object, Object)
            Public Shared ReadOnly SelectorTarget As New GenericMaxPositionPlainSelectorCache(Of T)
            Friend Function Select2(pair As Object) As Object
                Return pair.值2
            End Function
        End Class

        ''' <summary>
        ''' This is the same cache form, and Select2 returns the pair's 值2 late-bound.
        ''' </summary>
        Friend NotInheritable Class GenericMinPositionPlainSelectorCache(Of T)
            Public Shared cachedSelector As Func(Of Object, Object)
            Public Shared ReadOnly SelectorTarget As New GenericMinPositionPlainSelectorCache(Of T)
            Friend Function Select2(pair As Object) As Object
                Return pair.值2
            End Function
        End Class
#End Region

#Region "Pens drawn around text boxes (神扩展/神扩展.文本框画笔与ListView项.vb)"
        ''' <summary>A pen for the text boxes of a control.</summary>
        Friend NotInheritable Class ControlPenPainter
            Public Pen As Pen
            Public Target As Control
            Friend Function MatchesTarget(entry As DORVAZO.键值II(Of Control, Pen)) As Boolean
                ' Is compares references, so only the very same control instance matches, not
                ' merely an equal one.
                Return entry.值 Is Target
            End Function
            ''' <summary>Draws the borders now, as the Paint handler does.</summary>
            Friend Sub PaintControl(c As Control)
                ' CreateGraphics draws outside a Paint event, so the borders last only until the
                ' control next repaints. Using disposes the Graphics once OnControlPaint returns,
                ' so the handler must not keep it.
                Using g As Graphics = c.CreateGraphics()
                    OnControlPaint(c, New PaintEventArgs(g, c.ClientRectangle))
                End Using
            End Sub
        End Class

        Friend NotInheritable Class DelegateCache
            Public Shared ReadOnly Instance As New DelegateCache
            ''' <summary>An entry whose control is gone.</summary>
            Friend Function IsValueEmpty(entry As DORVAZO.键值II(Of Control, Pen)) As Boolean
                ' This predicate keeps no state, which lets the single shared Instance serve every
                ' caller.
                Return entry.值 Is Nothing
            End Function
        End Class

        Friend NotInheritable Class PaintArgsState
            Public Sender As Object
            Public PaintArgs As PaintEventArgs
            Friend Function MatchesSender(entry As DORVAZO.键值II(Of Control, Pen)) As Boolean
                ' This is a reference match against the Paint event's sender, so only the pen
                ' entries of the control being painted are chosen.
                Return entry.值 Is Sender
            End Function
        End Class

        Friend NotInheritable Class PaintWorkState
            Public Context As PaintArgsState
            Public Entry As DORVAZO.键值II(Of Control, Pen)
            ''' <summary>Draws the entry's pen around a text box, just outside its bounds.</summary>
            Friend Sub StyleTextBox(box As TextBox)
                ' Bounds is given in the parent's coordinates, so the frame lines up with the box
                ' only when PaintArgs.Graphics draws on that parent.
                Dim r As Rectangle = box.Bounds
                ' Inflate(1, 1) grows each side by one pixel. For example, a box at (10,10) of
                ' 100×20 gets a frame at (9,9) of 102×22.
                r.Inflate(1, 1)
                Context.PaintArgs.Graphics.DrawRectangle(Entry.值2, r)
            End Sub
        End Class

        Friend NotInheritable Class ControlRemovalState
            Public Target As Object
            Friend Function MatchesByReflection(entry As DORVAZO.键值II(Of Control, Pen)) As Boolean
                ' Object.Equals is True when both are Nothing and otherwise defers to the
                ' control's Equals, unlike the Is tests of the classes above.
                Return Object.Equals(entry.值, Target)
            End Function
        End Class
#End Region

#Region "Fading out (神扩展/神扩展.淡入淡出.图像.vb)"
        ''' <summary>
        ''' Shows copies of the image from opacity 1 down to 0 in steps of the given size, on the
        ''' host's thread when there is a host, waiting the delay after each frame; a stop
        ''' condition that answers True ends it early.
        ''' </summary>
        Private Sub FadeOut(source As Image, steps As Integer, delay As Single, host As Control, stopWhen As Func(Of Boolean), show As Action(Of Image))
            ' x counts down from 100. With steps 30 the frames are 100, 70, 40 and 10, so opacity
            ' 0 is reached only when steps divides 100. A negative steps gives no frame at all,
            ' and 0 repeats the first frame until stopWhen answers True.
            For x As Integer = 100 To 0 Step -steps
                ' 透明 gets a fresh Bitmap copy each time, never source itself. x/100 turns the
                ' count into an opacity, so 70 gives 0.7.
                Dim frame As Image = 透明(New Bitmap(source), CSng(x / 100))
                ' Without a host, show runs on the calling thread. With a host, Control.Invoke
                ' runs it on the host's thread and waits for it to finish.
                If host Is Nothing Then show(frame) Else host.Invoke(New CompletionHandler(Sub() show(frame)))
                ' The stop check follows the frame, so at least one frame is shown even when
                ' stopWhen is True from the start.
                If stopWhen IsNot Nothing AndAlso stopWhen() Then Exit For
                ' A zero delay skips the wait. Otherwise CInt rounds the Single to the nearest
                ' whole millisecond, with halves going to even, so 2.5 gives 2.
                If delay <> 0 Then 延时(CInt(delay), False)
            Next
        End Sub

        ''' <summary>
        ''' A runner reads these fields for FadeOut: Progress becomes the delay, Host the thread
        ''' owner, Continuation the stop check, and ImageReady the frame callback.
        ''' </summary>
        Friend NotInheritable Class FadeOutImageControlTimedState
            Public Progress As Single
            Public Host As Control
            Public Continuation As Func(Of Boolean)
            Public ImageReady As Action(Of Image)
        End Class

        Friend NotInheritable Class FadeOutImageControlTimedRunner
            Public Context As FadeOutImageControlTimedState
            Public SourceImage As Image
            Public Steps As Integer
            ''' <summary>
            ''' ProcessLoop takes no arguments, so it can be passed on as a parameterless delegate,
            ''' and it returns only after the whole fade.
            ''' </summary>
            Friend Sub ProcessLoop()
                FadeOut(SourceImage, Steps, Context.Progress, Context.Host, Context.Continuation, Context.ImageReady)
            End Sub
        End Class

        ''' <summary>
        ''' These are the same fields without a host, so the frames are shown on whatever thread
        ''' runs ProcessLoop.
        ''' </summary>
        Friend NotInheritable Class FadeOutImageTimedState
            Public Progress As Single
            Public Continuation As Func(Of Boolean)
            Public ImageReady As Action(Of Image)
        End Class

        Friend NotInheritable Class FadeOutImageTimedRunner
            Public Context As FadeOutImageTimedState
            Public Source As Image
            Public Steps As Integer
            Friend Sub ProcessLoop()
                FadeOut(Source, Steps, Context.Progress, Nothing, Context.Continuation, Context.ImageReady)
            End Sub
        End Class

        ''' <summary>
        ''' There is no stop check here, so the fade always runs through every frame.
        ''' </summary>
        Friend NotInheritable Class FadeOutImageIntervalState
            Public Progress As Single
            Public ImageReady As Action(Of Image)
        End Class

        Friend NotInheritable Class FadeOutImageIntervalRunner
            Public Context As FadeOutImageIntervalState
            Public Source As Image
            Public Steps As Integer
            Friend Sub ProcessLoop()
                FadeOut(Source, Steps, Context.Progress, Nothing, Nothing, Context.ImageReady)
            End Sub
        End Class

        ''' <summary>
        ''' The delay is 0 as well, so the frames are made one right after another with no wait.
        ''' </summary>
        Friend NotInheritable Class FadeOutImageCallbackState
            Public ImageReady As Action(Of Image)
        End Class

        Friend NotInheritable Class FadeOutImageCallbackRunner
            Public Context As FadeOutImageCallbackState
            Public Source As Image
            Public Steps As Integer
            Friend Sub ProcessLoop()
                FadeOut(Source, Steps, 0, Nothing, Nothing, Context.ImageReady)
            End Sub
        End Class
#End Region

#Region "Splitting and list editors (神扩展/神扩展.字符串替换与分割.vb, 神扩展/神扩展.ListView编辑.vb)"
        ''' <summary>Splits every piece found so far at one more separator.</summary>
        Friend NotInheritable Class SplitState
            Public Pattern As String
            Public IgnoreCase As Boolean
            Public Lines As List(Of String)
            ''' <summary>
            ''' This is called once per separator. With Pattern "a,b;c" and separators "," then ";",
            ''' Lines becomes [a, b;c] and then [a, b, c].
            ''' </summary>
            Friend Sub CollectMatches(separator As String)
                ' Regex.Split always gives at least one piece, so once seeded, Lines never empties
                ' again and Pattern is added only once.
                If Lines.Count = 0 Then Lines.Add(Pattern)
                ' A null or empty separator leaves Lines as it is. Regex.Escape("") would give an
                ' empty pattern, which splits between every character.
                If String.IsNullOrEmpty(separator) Then Return
                Dim options As RegexOptions = If(IgnoreCase, RegexOptions.IgnoreCase, RegexOptions.None)
                ' Regex.Escape makes the separator literal, so "." or "|" split only at that
                ' character. Lines is replaced by a new list, not changed in place.
                Lines = Lines.SelectMany(Function(l) Regex.Split(l, Regex.Escape(separator), options)).ToList()
            End Sub
        End Class

        ''' <summary>Sets a property, named by the entry's 键名称, of the editor control to the entry's 值.</summary>
        Friend NotInheritable Class ControlPropertySetter
            Public Target As Control
            Friend Sub ApplyProperty(entry As DORVAZO.键值(Of Object))
                ' CallByName with CallType.Let sets the property late-bound, so an unknown name or
                ' a value of the wrong type throws at run time. For example, 键名称 "Text" with 值
                ' "abc" sets Target.Text to "abc".
                CallByName(Target, entry.键名称, CallType.Let, entry.值)
            End Sub
        End Class
#End Region

    End Module
End Namespace

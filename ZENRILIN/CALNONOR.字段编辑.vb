' Opens an in-place editor for the binding behind a link in this control's text image. It looks up
' the binding that matches the link edit and sends inactive bindings to BindFieldValues. Enum
' fields get a pop-up menu whose clicks go to ApplyBinding. Any other field gets an editor
' control: a built-in input chosen by the field type's lower-cased name, or a type named by a
' DS标签链接编辑 attribute. That control is added to the parent, cached in _cachedImage, given the
' binding and link through 成员3, placed over the link, sized from attributes and passed to
' HookControlEvents.
Imports System.Reflection

Namespace ZENRILIN
    Friend Partial Class CALNONOR
        Inherits UserControl

        Private Sub BuildBindingControls(ByVal b As CT图形图像.彩色文字图像.链接编辑)
            ' The matcher holds the link edit so that its Matches method can serve as the
            ' FirstOrDefault predicate, which picks the first binding it accepts.
            Dim matcher As New LinkEditMatcher(Nothing)
            matcher.LinkEdit = b
            Dim m As Boolean
            Try
                ' Nothing is shown when the control is disabled, when no link editors are
                ' registered, or when there is no parent to host the editor.
                If Me.Enabled Then
                    If Me.DSL.LinkEditorList.Count = 0 Then Return
                    If Me.Parent Is Nothing Then Return
                    Dim g As FieldInfo = Nothing
                    Dim i As 变量绑定类.Value = Me.Bindings.FirstOrDefault(New Func(Of 变量绑定类.Value, Boolean)(AddressOf matcher.Matches))
                    ' A link with no matching binding has nothing to edit, so the method leaves
                    ' without showing anything.
                    If 神扩展.神扩展.不存在(i) Then Return
                    ' An inactive binding is a property: its editor is BindFieldValues'.
                    If Not i._isActive Then
                        Me.BindFieldValues(b)
                        Return
                    End If
                    ' Active bindings are read as fields. If Member is not a FieldInfo, the cast
                    ' throws and the outer Catch ends the method with no editor shown.
                    g = CType(i.Member, FieldInfo)
                    If g.FieldType.IsEnum Then
                        Dim k As [Enum] = CType(Me.GetFieldValue(g, i.Target), [Enum])
                        ' The binding and the link edit travel with the menu as its state, and
                        ' ApplyBinding is its click handler. The menu opens 14 pixels below the
                        ' top of the link's first region, in screen coordinates.
                        Dim menu As ContextMenuStrip = Me.CreateEnumContextMenu(k, New EventHandler(AddressOf ApplyBinding), New Object() {i, b})
                        menu.Show(Me.PointToScreen(b.位置(0).Location + CType(New Point(0, 14), Size)))
                        Return
                    End If
                    Try
                        ' m records whether the editor came from a DS标签链接编辑 attribute. If it did,
                        ' that attribute is also passed to 成员3.
                        m = False
                        Dim n As Object = Nothing
                        Dim linkEdits As DS标签链接编辑() = CType(g.GetCustomAttributes(GetType(DS标签链接编辑), False), DS标签链接编辑())
                        If linkEdits Is Nothing OrElse linkEdits.Length = 0 Then
                            ' Without an editor attribute, the lower-cased type name picks the
                            ' input. A name that matches no case leaves n as Nothing, so the
                            ' method returns before adding anything.
                            Dim t As String = g.FieldType.Name.ToLower()
                            Select Case t
                                Case "数值类型1", "数值类型2", "数值类型3", "数值类型4", "数值类型5", "数值类型6", "数值类型7", "数值类型8",
                                     "数值类型9", "数值类型10", "数值类型11", "数值类型12", "数值类型13", "数值类型14", "数值类型15", "数值类型16"
                                    n = New DS数字输入框
                                    AddHandler CType(n, DS数字输入框).Leave, AddressOf OnHostEvent
                                    AddHandler CType(n, DS数字输入框).按回车键, AddressOf ApplyInput
                                    Try
                                        Dim z As DS数字输入框 = CType(n, DS数字输入框)
                                        Dim numbers As 数值() = CType(g.GetCustomAttributes(GetType(数值), False), 数值())
                                        ' The range comes only from the first 数值 attribute.
                                        ' Without one, the input keeps its default limits.
                                        If numbers IsNot Nothing AndAlso numbers.Length <> 0 Then
                                            z.最大值 = CDec(numbers(0).Maximum)
                                            z.最小值 = CDec(numbers(0).Minimum)
                                        End If
                                        z.Text = CStr(g.GetValue(i.Target))
                                    Catch ex As Exception
                                    End Try
                                    CallByName(n, "成员1", CallType.Let, g.GetValue(i.Target))
                                Case "文本类型"
                                    n = New TextBox
                                    AddHandler CType(n, TextBox).Leave, AddressOf OnHostEvent
                                    Try
                                        Dim x As TextBox = CType(n, TextBox)
                                        Dim texts As 文本() = CType(g.GetCustomAttributes(GetType(文本), False), 文本())
                                        If texts IsNot Nothing AndAlso texts.Length <> 0 Then
                                            x.MaxLength = CInt(texts(0).Size)
                                        End If
                                        x.ImeMode = ImeMode.On
                                        x.Text = CStr(g.GetValue(i.Target))
                                    Catch ex As Exception
                                    End Try
                                    CallByName(n, "成员2", CallType.Let, g.GetValue(i.Target))
                                Case "日期类型1", "日期类型2"
                                    n = New DateTimePicker
                                    AddHandler CType(n, DateTimePicker).Leave, AddressOf OnHostEvent
                                    Try
                                        Dim picker As DateTimePicker = CType(n, DateTimePicker)
                                        Dim formats As 日期格式() = CType(g.GetCustomAttributes(GetType(日期格式), False), 日期格式())
                                        If formats IsNot Nothing AndAlso formats.Length <> 0 Then
                                            picker.Format = DateTimePickerFormat.Custom
                                            picker.CustomFormat = DirectCast(formats(0).FormatText, String)
                                        End If
                                        ' If the field value cannot convert to a date, CDate
                                        ' throws and the picker keeps its current value.
                                        picker.Value = CDate(g.GetValue(i.Target))
                                    Catch ex As Exception
                                    End Try
                            End Select
                        Else
                            m = True
                            ' The attribute's LinkType is created with its parameterless
                            ' constructor. Each 字段和属性值 attribute then presets one member. Last,
                            ' the field's current value is written to the member that the
                            ' attribute names.
                            n = Activator.CreateInstance(linkEdits(0).LinkType)
                            Dim values As 字段和属性值() = CType(g.GetCustomAttributes(GetType(字段和属性值), False), 字段和属性值())
                            If values IsNot Nothing AndAlso values.Length <> 0 Then
                                For Each value As 字段和属性值 In values
                                    TrySetFieldOrProperty(n, DirectCast(value.MemberName, String), value.MemberValue, value.Enabled)
                                Next
                            End If
                            TrySetFieldOrProperty(n, DirectCast(linkEdits(0).LinkMember, String), Me.GetFieldValue(g, i.Target), linkEdits(0).Enabled)
                        End If
                        If n Is Nothing Then Return
                        ' The editor sits in the parent's control list, not in this control's.
                        ' That is why 成员4 adds this control's location to the link's offset.
                        Me.Parent.Controls.Add(CType(n, Control))
                        _cachedImage = CType(n, Control)
                        CallByName(n, "成员3", CallType.Let, CObj(If(m, New Object() {i, b, linkEdits(0)}, New Object() {i, b})))
                        CallByName(n, "成员4", CallType.Let, Me.Location + CType(b.位置(0).Location, Size))
                        CallByName(n, "方法1", CallType.Method)
                        Try
                            ' Size attributes are optional. An error while reading them is caught
                            ' here, so the events are still hooked and 方法2 and 方法3 still run.
                            Dim ch As 控件宽度() = CType(g.GetCustomAttributes(GetType(控件宽度), False), 控件宽度())
                            If ch IsNot Nothing AndAlso ch.Length <> 0 Then
                                CallByName(n, "成员5", CallType.Let, ch(0).Width)
                            End If
                            ch = CType(g.GetCustomAttributes(GetType(控件高度), False), 控件宽度())
                            If ch IsNot Nothing AndAlso ch.Length <> 0 Then
                                CallByName(n, "成员6", CallType.Let, ch(0).Width)
                            End If
                        Catch ex As Exception
                        End Try
                        Me.HookControlEvents(CType(n, Control))
                        CallByName(n, "方法2", CallType.Method)
                        CallByName(n, "方法3", CallType.Method)
                        Console.WriteLine("消息")
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace

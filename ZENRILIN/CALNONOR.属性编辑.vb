' Opens an in-place editor over one labelled field of the control's bound object when that field's
' link is activated. It finds the binding by name, which gives a PropertyInfo and its target. An
' enum property gets a context menu that reports the chosen value to ApplyBinding. Any other
' property gets an editor picked from attributes or from its lowercased type name; that editor is
' added to the parent, cached in _cachedImage and wired to HookControlEvents, OnHostEvent and
' ApplyInput. Exceptions are swallowed, so a failure opens no editor and raises nothing.
Imports System.Net, System.Text, System.IO, System.Web
Imports System.Runtime.InteropServices
Imports ZENRILIN.文件操作
Imports System.Security.Cryptography
Imports System.Reflection

Namespace ZENRILIN
    Partial Friend Class CALNONOR
        Inherits System.Windows.Forms.UserControl

        Private Sub BindFieldValues(ByVal b As CT图形图像.彩色文字图像.链接编辑)
            Dim 属性 As PropertyInfo
            Dim 绑定 As 变量绑定类.Value
            Dim 编辑控件 As Object
            Dim 链接编辑特性 As DS标签链接编辑()
            Dim 设置值 As 字段和属性值()
            Dim 文本设置 As 文本()
            Dim 数值范围 As 数值()
            Dim 当前控件 As Object
            Dim 尺寸设置 As 控件宽度()
            Dim 日期设置 As 日期格式()
            Dim 类型名 As String
            Dim 枚举值 As [Enum]
            Dim 日期框 As DateTimePicker
            Dim 有链接编辑 As Boolean
            Dim 文本框 As TextBox
            Dim 数字框 As DS数字输入框
            Try
                ' With no bindings there is nothing to edit, and with no parent the editor has no
                ' container to be added to.
                If Me.Bindings.Count = 0 OrElse Me.Parent Is Nothing Then
                    Exit Sub
                End If
                属性 = Nothing
                绑定 = Me.Bindings.FirstOrDefault(Function(成员项) 成员项.Name = b.Name)
                ' No binding shares the link's name, so the link is not editable and nothing
                ' opens; with duplicate names, FirstOrDefault picked the first one.
                If 神扩展.神扩展.不存在(绑定) Then
                    Exit Sub
                End If
                属性 = CType(绑定.Member, PropertyInfo)
                If 属性.PropertyType.IsEnum Then
                    枚举值 = CType(GetPropertyValue(属性, 绑定.Target), [Enum])
                    ' The binding and the link travel with the ApplyBinding callback as an object
                    ' array, and the menu starts from the property's current value.
                    Dim 菜单 As ContextMenuStrip = CreateEnumContextMenu(枚举值, AddressOf ApplyBinding, New Object() {绑定, b})
                    菜单.Show(Me.PointToScreen(b.位置(0).Location + CType(New Point(0, 14), Size)))
                Else
                    Try
                        有链接编辑 = False
                        编辑控件 = Nothing
                        链接编辑特性 = CType(属性.GetCustomAttributes(GetType(DS标签链接编辑), False), DS标签链接编辑())
                        If 链接编辑特性 IsNot Nothing AndAlso 链接编辑特性.Length <> 0 Then
                            有链接编辑 = True
                            编辑控件 = Activator.CreateInstance(链接编辑特性(0).LinkType)
                            设置值 = CType(属性.GetCustomAttributes(GetType(字段和属性值), False), 字段和属性值())
                            If 设置值 IsNot Nothing AndAlso 设置值.Length <> 0 Then
                                ' Each 字段和属性值 attribute presets one member of the new editor,
                                ' before the linked member receives the current value.
                                For Each 设置项 As 字段和属性值 In 设置值
                                    TrySetFieldOrProperty(编辑控件, 设置项.MemberName, 设置项.MemberValue, 设置项.Enabled)
                                Next
                            End If
                            TrySetFieldOrProperty(编辑控件, 链接编辑特性(0).LinkMember, GetPropertyValue(属性, 绑定.Target), 链接编辑特性(0).Enabled)
                        Else
                            类型名 = 属性.PropertyType.Name.ToLower()
                            Select Case 类型名
                                Case IntConstOps.GetString(12436)
                                    编辑控件 = New TextBox
                                    AddHandler CType(编辑控件, TextBox).LostFocus, AddressOf OnHostEvent
                                    ' Problems with MaxLength or the initial text are ignored, so
                                    ' the text box still opens, possibly empty.
                                    Try
                                        文本框 = CType(编辑控件, TextBox)
                                        文本设置 = CType(属性.GetCustomAttributes(GetType(文本), False), 文本())
                                        If 文本设置 IsNot Nothing AndAlso 文本设置.Length <> 0 Then
                                            文本框.MaxLength = CInt(文本设置(0).Size)
                                        End If
                                        文本框.ImeMode = ImeMode.On
                                        文本框.Text = CStr(属性.GetValue(绑定.Target, Nothing))
                                    Catch ex As Exception
                                    End Try
                                    CallByName(编辑控件, IntConstOps.GetString(8710), CallType.Let, 属性.GetValue(绑定.Target, Nothing))
                                ' Sixteen type names share the DS数字输入框 editor.
                                Case IntConstOps.GetString(12452), IntConstOps.GetString(12470), IntConstOps.GetString(12484), IntConstOps.GetString(12498),
                                     IntConstOps.GetString(12512), IntConstOps.GetString(12528), IntConstOps.GetString(12544), IntConstOps.GetString(12562),
                                     IntConstOps.GetString(12574), IntConstOps.GetString(12594), IntConstOps.GetString(12610), IntConstOps.GetString(12626),
                                     IntConstOps.GetString(12642), IntConstOps.GetString(12660), IntConstOps.GetString(12674), IntConstOps.GetString(12690)
                                    编辑控件 = New DS数字输入框
                                    AddHandler CType(编辑控件, DS数字输入框).LostFocus, AddressOf OnHostEvent
                                    ' Pressing Enter in this box goes to ApplyInput, while losing
                                    ' focus goes to OnHostEvent, the same as the other editors.
                                    AddHandler CType(编辑控件, DS数字输入框).按回车键, AddressOf ApplyInput
                                    Try
                                        数字框 = CType(编辑控件, DS数字输入框)
                                        数值范围 = CType(属性.GetCustomAttributes(GetType(数值), False), 数值())
                                        ' When a 数值 attribute is present, its Minimum and Maximum
                                        ' become the box's limits.
                                        If 数值范围 IsNot Nothing AndAlso 数值范围.Length <> 0 Then
                                            数字框.最小值 = CDec(数值范围(0).Minimum)
                                            数字框.最大值 = CDec(数值范围(0).Maximum)
                                        End If
                                        数字框.Text = CStr(属性.GetValue(绑定.Target, Nothing))
                                    Catch
                                    End Try
                                    CallByName(编辑控件, IntConstOps.GetString(12736), CallType.Let, 属性.GetValue(绑定.Target, Nothing))
                                Case IntConstOps.GetString(12704), IntConstOps.GetString(12716)
                                    编辑控件 = New DateTimePicker
                                    AddHandler CType(编辑控件, DateTimePicker).LostFocus, AddressOf OnHostEvent
                                    日期框 = CType(编辑控件, DateTimePicker)
                                    日期设置 = CType(属性.GetCustomAttributes(GetType(日期格式), False), 日期格式())
                                    ' A 日期格式 attribute switches the picker to a custom format
                                    ' string; without one the picker keeps its default format.
                                    If 日期设置 IsNot Nothing AndAlso 日期设置.Length <> 0 Then
                                        日期框.Format = DateTimePickerFormat.Custom
                                        日期框.CustomFormat = 日期设置(0).FormatText
                                    End If
                                    ' If the value cannot convert to a date, the picker keeps its
                                    ' default value.
                                    Try
                                        日期框.Value = CDate(属性.GetValue(绑定.Target, Nothing))
                                    Catch ex As Exception
                                    End Try
                            End Select
                        End If
                        If 编辑控件 IsNot Nothing Then
                            Me.Parent.Controls.Add(CType(编辑控件, Control))
                            ' _cachedImage keeps a reference to the editor that is open now.
                            _cachedImage = CType(编辑控件, Control)
                            当前控件 = 编辑控件
                            ' The third element, the link-edit attribute, is present only when the
                            ' editor came from DS标签链接编辑, so the stored array has two or three
                            ' elements.
                            CallByName(当前控件, IntConstOps.GetString(8700), CallType.Let, CObj(If(有链接编辑, New Object() {绑定, b, 链接编辑特性(0)}, New Object() {绑定, b})))
                            ' Both locations are relative to the parent, so adding the first
                            ' region's offset to this control's location places the editor over
                            ' the link.
                            CallByName(当前控件, IntConstOps.GetString(12748), CallType.Let, Me.Location + CType(b.位置(0).Location, Size))
                            CallByName(当前控件, IntConstOps.GetString(12768), CallType.Method)
                            ' Errors while sizing from the width and height attributes are
                            ' ignored, and the editor keeps its default size.
                            Try
                                尺寸设置 = CType(属性.GetCustomAttributes(GetType(控件宽度), False), 控件宽度())
                                If 尺寸设置 IsNot Nothing AndAlso 尺寸设置.Length <> 0 Then
                                    CallByName(当前控件, IntConstOps.GetString(12780), CallType.Let, 尺寸设置(0).Width)
                                End If
                                尺寸设置 = CType(属性.GetCustomAttributes(GetType(控件高度), False), 控件宽度())
                                If 尺寸设置 IsNot Nothing AndAlso 尺寸设置.Length <> 0 Then
                                    CallByName(当前控件, IntConstOps.GetString(12794), CallType.Let, 尺寸设置(0).Width)
                                End If
                            Catch
                            End Try
                            ' The editor's events are wired only after it has been placed and
                            ' sized.
                            HookControlEvents(CType(编辑控件, Control))
                            CallByName(当前控件, IntConstOps.GetString(12810), CallType.Method)
                            CallByName(当前控件, IntConstOps.GetString(12838), CallType.Method)
                            ' A keystroke from IntConstOps.GetString is sent to whichever window
                            ' has focus after the two calls above.
                            SendKeys.Send(IntConstOps.GetString(7150))
                            当前控件 = Nothing
                        End If
                    Catch
                    End Try
                End If
            Catch
            End Try
        End Sub

    End Class
End Namespace

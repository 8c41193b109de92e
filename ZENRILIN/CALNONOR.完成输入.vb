' Copies a value edited in a control back into a bound field or property, then completes the edit
' and raises 完成变量编辑. ApplyBindings reads an object array from the sender, picks a field or
' property path by v._isActive, and chooses how to read the sender's value by its lower-cased type
' name. HookControlEvents walks a control tree, wiring KeyDown and ControlAdded and copying each
' parent's Tag downward. OnControlAdded applies the same wiring to controls added later. Any
' exception inside ApplyBindings is swallowed, so no step after the failing one runs.
Imports System.Reflection
Imports ZENRILIN.CALNONOR

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

    Private Sub ApplyBindings(sender As Object)
        Try
            ' Returns early when the sender's member yields Nothing; a sender lacking the member
            ' throws, and the outer Catch swallows it.
            If CallByName(sender, "", CallType.Get) Is Nothing Then
                Return
            End If
            Dim source As Object = sender
            ' Array layout is the binding value at index 0, the link passed to the event at index
            ' 1, and an optional link editor at index 2; fewer than two elements throw into the
            ' outer Catch.
            Dim g As Object() = CType(CallByName(sender, "", CallType.Get), Object())
            Dim v As 变量绑定类.Value = CType(g(0), 变量绑定类.Value)
            Dim 链接 As CT图形图像.彩色文字图像.链接编辑 = CType(g(1), CT图形图像.彩色文字图像.链接编辑)
            Dim k As DS标签链接编辑 = CType(If(g.Length = 3, g(2), Nothing), DS标签链接编辑)

            ' True treats Member as a FieldInfo, false as a PropertyInfo; a mismatched cast throws
            ' and the edit ends silently.
            If v._isActive Then
                Dim m As String = source.GetType().Name.ToLower()
                If m = "" Then
                    CType(v.Member, FieldInfo).SetValue(v.Target, CallByName(source, "", CallType.Get))
                ElseIf m = "" Then
                    ' Convert.ChangeType adapts the control's value to the field type, so text
                    ' "42" bound to an Integer field is stored as 42.
                    CType(v.Member, FieldInfo).SetValue(v.Target, Convert.ChangeType(CallByName(source, "", CallType.Get), CType(v.Member, FieldInfo).FieldType))
                ElseIf m = "" Then
                    CType(v.Member, FieldInfo).SetValue(v.Target, Convert.ChangeType(CallByName(source, "", CallType.Get), CType(v.Member, FieldInfo).FieldType))
                ElseIf k IsNot Nothing Then
                    ' A failed property lookup or conversion goes on to the outer Catch, so the
                    ' edit does not complete and the event is not raised.
                    Try
                        ' GetProperty returns Nothing when LinkMember names no property, and the
                        ' GetValue call on it then throws.
                        Dim n As Object = source.GetType().GetProperty(CStr(k.LinkMember)).GetValue(source, Nothing)
                        CType(v.Member, FieldInfo).SetValue(v.Target, Convert.ChangeType(n, CType(v.Member, FieldInfo).FieldType))
                    Catch ex As Exception
                        Throw
                    End Try
                End If
            Else
                Dim o As String = source.GetType().Name.ToLower()
                If o = "" Then
                    CType(v.Member, PropertyInfo).SetValue(v.Target, CallByName(source, "", CallType.Get), Nothing)
                ElseIf o = "" Then
                    CType(v.Member, PropertyInfo).SetValue(v.Target, Convert.ChangeType(CallByName(source, "", CallType.Get), CType(v.Member, PropertyInfo).PropertyType), Nothing)
                ElseIf o = "" Then
                    CType(v.Member, PropertyInfo).SetValue(v.Target, Convert.ChangeType(CallByName(source, "", CallType.Get), CType(v.Member, PropertyInfo).PropertyType), Nothing)
                ElseIf k IsNot Nothing Then
                    Try
                        Dim p As Object = source.GetType().GetProperty(CStr(k.LinkMember)).GetValue(source, Nothing)
                        CType(v.Member, PropertyInfo).SetValue(v.Target, Convert.ChangeType(p, CType(v.Member, PropertyInfo).PropertyType), Nothing)
                    Catch ex As Exception
                        Throw
                    End Try
                End If
            End If

            ' Runs only after a successful write, so a failed write also skips registration and
            ' the event.
            CallByName(sender, "", CallType.Method)
            ' In manual mode every completed edit registers the binding, which raises the change
            ' when the member's value differs from the cached one.
            If _updateMode = 更新方式.手动 Then
                Bindings.Register(v)
            End If
            RaiseEvent 完成变量编辑(链接)
        Catch ex As Exception
        End Try
    End Sub

#Region "完成输入"

    Private Sub HookControlEvents(ine As Control)
        AddHandler ine.KeyDown, AddressOf HandleKeyDown
        AddHandler ine.ControlAdded, AddressOf OnControlAdded

        ' Each child takes the parent's Tag, so the same value is reachable from any nested
        ' control.
        For Each e As Control In ine.Controls
            AddHandler e.KeyDown, AddressOf HandleKeyDown
            AddHandler e.ControlAdded, AddressOf OnControlAdded
            e.Tag = ine.Tag
            If e.HasChildren Then
                HookControlEvents(e)
            End If
        Next
    End Sub

    Private Sub OnControlAdded(sender As Object, e As ControlEventArgs)
        ' Hooks the newly added child so that it and its descendants get the same
        ' handlers and Tag.
        e.Control.Tag = CType(sender, Control).Tag
        HookControlEvents(e.Control)
    End Sub

    ''' <summary>
    ''' Passes the raising control on unchanged.
    ''' </summary>
    Private Sub OnHostEvent(sender As Object, e As EventArgs)
        ApplyBindings(sender)
    End Sub

#End Region
End Class
End Namespace

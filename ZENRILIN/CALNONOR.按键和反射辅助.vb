' Gives the control keyboard handling, a context-menu builder for enums, and reflection helpers
' that read or write any object's fields and properties by name. The reflection helpers search
' public and non-public, instance and static members. They report failure by returning False or
' Nothing instead of throwing. TrySetFieldOrProperty tries a field first, then a property, and
' converts the value to that member's type. FindField and FindProperty scan member lists by name,
' and GetFieldValue and GetPropertyValue read through the members they return.
Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits System.Windows.Forms.UserControl

#Region "键盘事件处理"
    ''' <summary>
    ''' Enter stores the sending control in Me.Tag. Escape uses CallByName to late-bind a method
    ''' call on the sender, naming the method by the string literal. Every other key is ignored.
    ''' </summary>
    Private Sub HandleKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim KeyCode As System.Windows.Forms.Keys = e.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Return
                Try
                    Me.Tag = sender
                Catch ex As System.Exception
                End Try
            Case System.Windows.Forms.Keys.Escape
                CallByName(sender, "METHOD_NAME", CallType.Method)
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Assigns value g to the member of object b whose name is e; e must be a String because of the
    ''' DirectCast. Returns True when the assignment succeeds, and False for any failure, including
    ''' a name that matches no field or property.
    ''' </summary>
    Friend Shared Function TrySetFieldOrProperty(ByVal b As Object, ByVal e As Object, ByVal g As Object, Optional ByVal i As Boolean = True) As Boolean

        Dim k As Boolean
        Dim m As System.Type, n As System.Reflection.FieldInfo, q As System.Reflection.BindingFlags
        Dim r As System.Reflection.PropertyInfo

        q = System.Reflection.BindingFlags.Instance Or
            System.Reflection.BindingFlags.Static Or
            System.Reflection.BindingFlags.Public Or
            System.Reflection.BindingFlags.NonPublic

        ' With i False the flags stay as they are, so the name must match case exactly.
        If i = False Then GoTo 敬开一次

        ' BindingFlags.IgnoreCase has value 1. The sum 60 (Instance 4 + Static 8 + Public 16 +
        ' NonPublic 32) becomes 61, which makes both lookups case-insensitive.
        q = CType(q + 1, System.Reflection.BindingFlags)

敬开一次: Try
            m = b.GetType
            n = m.GetField(DirectCast(e, String), q)

            If n Is Nothing Then
                r = m.GetProperty(DirectCast(e, String), q)

                ' If no property matched either, r is Nothing and this access throws, so the Catch
                ' returns False.
                If r.CanWrite = True Then
                    ' Enum.Parse ignores case here and also accepts numeric text, so both a member
                    ' name and a digit string can set an enum property.
                    If r.PropertyType.IsEnum Then
                        r.SetValue(b, [Enum].Parse(r.PropertyType, g.ToString(), True), Nothing)
                        k = True
                    Else
                        ' CTypeDynamic applies Visual Basic conversion rules at run time, for
                        ' example the string "12" to Integer 12. A failed conversion falls into
                        ' the Catch.
                        r.SetValue(b, CTypeDynamic(g, r.PropertyType), Nothing)
                        k = True
                    End If
                Else
                    k = False
                End If
            Else
                If n.FieldType.IsEnum Then
                    n.SetValue(b, [Enum].Parse(n.FieldType, g.ToString(), True))
                Else
                    n.SetValue(b, CTypeDynamic(g, n.FieldType))
                End If
                k = True
            End If

        Catch ex As System.Exception
            k = False
        End Try
        Return k
    End Function

#Region "获取枚举右键菜单"
    Friend Function CreateEnumContextMenu(ByVal Enumj As [Enum], ByVal Eventp As System.EventHandler, Optional ByVal Iconuse As Object = Nothing) As System.Windows.Forms.ContextMenuStrip
        Dim enum_string() As String = GetEnumNames(Enumj)
        Dim i As Integer, j As Integer, ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip, ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
        ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip
        With ContextMenuStrip1
            ' The same Iconuse object goes on the strip and on every item, so a Click handler can
            ' reach it through the item it receives as sender.
            .Tag = Iconuse
            .ShowImageMargin = False
            .ShowCheckMargin = False
            .RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        End With
        ' For an enum with no members, i is -1, the loop never runs, and an empty strip is
        ' returned.
        i = enum_string.Length - 1
        For j = 0 To i
            ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem(enum_string(j))
            With ToolStripMenuItem1
                .Text = enum_string(j)
                .Tag = Iconuse
            End With
            ContextMenuStrip1.Items.Add(ToolStripMenuItem1)
            ' All items share one handler, which can tell them apart by the sender's Text.
            If Eventp IsNot Nothing Then AddHandler ToolStripMenuItem1.Click, Eventp
        Next

        Return ContextMenuStrip1
    End Function

#End Region

#Region "全局函数"

#Region "获取某个窗体里定义的全局字段, 用BindingFlag.Static将获取到定义的全局常变量"
    ''' <summary>
    ''' A missing field, an exception and a field that actually holds Nothing all return Nothing, so
    ''' callers cannot tell these cases apart.
    ''' </summary>
    Friend Function GetFieldValueByName(Of T As Class)(ByVal target As T, ByVal fieldName As String) As Object
        Dim fieldInfo As System.Reflection.FieldInfo, targetType As System.Type, bindingFlags1 As System.Reflection.BindingFlags

        bindingFlags1 = System.Reflection.BindingFlags.IgnoreCase Or
                                        System.Reflection.BindingFlags.Instance Or
                                        System.Reflection.BindingFlags.Static Or
                                        System.Reflection.BindingFlags.Public Or
                                        System.Reflection.BindingFlags.NonPublic

        Try
            targetType = target.GetType
            fieldInfo = targetType.GetField(fieldName, bindingFlags1)

            If fieldInfo Is Nothing Then
                Return Nothing
            End If

            Return fieldInfo.GetValue(target)

        Catch ex As System.Exception
            Return Nothing
        End Try

    End Function

    Friend Function GetEnumNames(ByVal Enumj As [Enum]) As String()

        ' Enum.GetNames orders the names by their underlying values, and that order sets the menu
        ' order.
        Return System.Enum.GetNames(Enumj.GetType)

    End Function
#End Region

#Region "获取私有字段"
    Friend Function FindField(ByVal txt As Object, ByVal ErrName As String) As System.Reflection.FieldInfo
        Dim bindflag As System.Reflection.BindingFlags

        Dim getField As System.Reflection.FieldInfo
        Dim Obj2() As System.Reflection.FieldInfo, ObjIndex As Integer
        Select Case 1
            Case 1
                Try
                    bindflag = System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic
                    ' GetFields with these flags also lists non-public and static fields.
                    Obj2 = txt.GetType.GetFields(bindflag)
                    ObjIndex = 0
' Once the index passes the last field, the search ends and returns Nothing.
CreateItem:         If ObjIndex <= Obj2.Length - 1 Then getField = Obj2(ObjIndex) Else getField = Nothing : Return getField
                    GoTo EndCheck
Add1:               ObjIndex += 1
                    GoTo CreateItem
' Both names are lowercased, so "TextBox1" matches "textbox1". The first match in GetFields order
' wins. A Nothing ErrName throws and ends up returning Nothing.
EndCheck:           If getField.Name.ToLower() = ErrName.ToLower() Then Return getField Else GoTo Add1

                Catch ex As System.Exception
                    getField = Nothing
                End Try
                Return getField
        End Select
    End Function

    Friend Function FindProperty(ByVal txt As Object, ByVal ErrName As String) As System.Reflection.PropertyInfo
        Dim getProperty As System.Reflection.PropertyInfo

        Select Case 1
            Case 1
                Try
                    Dim bindflag As System.Reflection.BindingFlags = System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic
                    Dim Obj2() As System.Reflection.PropertyInfo, ObjIndex As Integer
                    Obj2 = txt.GetType.GetProperties(bindflag)
                    ObjIndex = 0
CreateItem:         If ObjIndex <= Obj2.Length - 1 Then

                    Else
                        getProperty = Nothing
                        Return getProperty
                    End If
                    getProperty = Obj2(ObjIndex)
                    GoTo EndCheck
Add1:               ObjIndex += 1
                    GoTo CreateItem
' Uses the same lowercase comparison and first-match rule as FindField, applied to the property
' list.
EndCheck:           If getProperty.Name.ToLower() = ErrName.ToLower() Then Return getProperty Else GoTo Add1

                Catch ex As System.Exception
                    getProperty = Nothing
                End Try
        End Select
        Return getProperty
    End Function

    Friend Function GetFieldValue(ByVal getfield As System.Reflection.FieldInfo, ByVal b As Object) As Object
        ' No null check is made, so passing a Nothing result from FindField throws here.
        Return getfield.GetValue(b)
    End Function
    Friend Function GetPropertyValue(ByVal getproperty As System.Reflection.PropertyInfo, ByVal b As Object) As Object
        Return getproperty.GetValue(b, Nothing)
    End Function
#End Region
#End Region

    ''' <summary>
    ''' The b argument is ignored. The call passes the same point (-1, -1) that InitializeControls
    ''' uses.
    ''' </summary>
    Private Sub ClearHoverTarget(ByVal b As CT图形图像.彩色文字图像.文本块)
        HandleLinkClick(New System.Drawing.Point(-1, -1))
    End Sub

    Private Sub InitializeControls()
        If Me.IsDisposed Then Return
        _accessibleText = Me.Text
        ' Invoke runs HandleLinkClick synchronously on the thread that owns the control's handle,
        ' and waits until it finishes.
        Me.Invoke(New Action(Sub() HandleLinkClick(New System.Drawing.Point(-1, -1))))
    End Sub

End Class
End Namespace

' Provides in-place editing of ListView cells. A left mouse press on a cell whose column Tag holds
' a 列编辑 configuration creates an editor control over the cell, copies the cell text into a named
' editor property, and hooks focus and key handlers. The 列编辑 object is the state shared between
' handlers: it caches the list, item and subitem, and the editor's own Tag points back to it. On
' lost focus the property value is written back to the cell, the editor is disposed, and
' ListView完成编辑 is raised. 列序号 maps a subitem to a column index from its X position.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports System.Web.HttpUtility
Imports System.Reflection

Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

#End Region

Namespace ZENRILIN.神扩展

    Partial Public Module 神扩展

#Region "ListView编辑"

#Region "LV子控件"

        Public Event ListView完成编辑 As ListView完成编辑EventHandler

        ''' <summary>
        ''' 转换为进行编辑状态
        ''' </summary>
        Private Sub OnListViewMouseDown(ByVal b As Object, ByVal e As MouseEventArgs)
            If b Is Nothing Then Return
            ' Comparisons evaluate left to right, so this reads as (Button = Left) = False and
            ' only left presses continue.
            If e.Button = MouseButtons.Left = False Then Return
            Dim Lv As ListView = b
            Dim lvi As ListViewHitTestInfo = Lv.HitTest(e.X, e.Y)
            If lvi.SubItem Is Nothing Then Return
            Try
                Dim dic As New ControlPropertySetter
                ' The subitem's position in the item's SubItems is used as the column index.
                Dim clmid As Integer = lvi.Item.SubItems.IndexOf(lvi.SubItem)
                If clmid = -1 Then Return
                Dim k As 列编辑

                If Lv.Columns(clmid).Tag Is Nothing Then
                    Return
                End If
                ' Only a Tag whose runtime type name matches this exact name is accepted, so other
                ' Tag objects leave the cell uneditable.
                If Lv.Columns(clmid).Tag.GetType.Name <> "<unreadable string 1>" Then
                    Return
                End If
                k = Lv.Columns(clmid).Tag
                If Not k.IsEditable Then Return

                ' These caches are what the lost-focus handler later reads, and each new edit in
                ' this column overwrites them.
                k.ValueCacheA = lvi.SubItem
                k.ValueCacheB = Lv
                k.ValueCacheC = lvi.Item

                ' A custom setup function replaces the built-in editor entirely, so no control is
                ' created or hooked.
                If k.Lv子控件设置函数 IsNot Nothing Then
                    k.Lv子控件设置函数(lvi.Item, lvi.SubItem)
                    Return
                End If
                ' ColumnType must have a parameterless constructor and be a Control; otherwise the
                ' exception reaches the message box below.
                dic.Target = CType(Activator.CreateInstance(k.ColumnType), Control)
                If dic.Target Is Nothing Then Return

                Lv.Controls.Add(dic.Target)
                If 存在(Of DORVAZO.IniDictionary(Of Object))(k.OptionSource) Then

                    遍历(Of DORVAZO.键值(Of Object))(k.OptionSource, AddressOf dic.ApplyProperty)

                End If

                AddHandler dic.Target.LostFocus, AddressOf OnEditorLostFocus
                AddHandler dic.Target.KeyDown, AddressOf OnEditorKeyDown
                dic.Target.Tag = k

                dic.Target.Location = lvi.SubItem.Bounds.Location
                ' For column 0, the subitem bounds span the whole row, so the width comes from the
                ' first column instead.
                If clmid <> 0 Then
                    dic.Target.Size = lvi.SubItem.Bounds.Size
                Else
                    dic.Target.Size = New Size(Lv.Columns(0).Width, lvi.Item.SubItems(0).Bounds.Height)
                End If

                dic.Target.BringToFront()
                dic.Target.Focus()

                '  属性
                Dim pty As PropertyInfo = 获取属性(Of Control)(dic.Target, CStr(k.DefaultValue))
                ' DefaultValue names the editor property that mirrors the cell text; the text is
                ' converted to that property's type, and a failed conversion is reported through
                ' the message box.
                pty.SetValue(dic.Target, Convert.ChangeType(lvi.SubItem.Text, pty.PropertyType))

                Dim q As String = k.ColumnType.Name.ToLower
                ' Selecting all applies only to the two editor type names matched here, compared
                ' in lower case.
                If q = "<unreadable string 2>" Then
                    CType(dic.Target, TextBox).SelectAll()
                ElseIf q = "<unreadable string 3>" Then
                    CType(dic.Target, ComboBox).SelectAll()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "")
            End Try
        End Sub
        Private Sub OnEditorLostFocus(ByVal b As Object, ByVal e As System.EventArgs)
            Try
                Dim zp As Control = b
                If zp Is Nothing Then Return
                If zp.Tag Is Nothing Then Return
                If zp.Tag.GetType.Name <> "<unreadable string 1>" Then Return
                Dim k As 列编辑 = zp.Tag
                If Not k.IsEditable Then
                    zp.Dispose()
                    Return
                End If
                If k.ValueCacheA Is Nothing Then
                    zp.Dispose()
                    Return
                End If
                Dim kz As Object = k.ValueCacheA

                Dim pty As PropertyInfo = 获取属性(Of Control)(zp, CStr(k.DefaultValue))

                ' The null-conditional read keeps a missing property from throwing here.
                CType(kz, ListViewItem.ListViewSubItem).Text = CStr(pty?.GetValue(zp))

                zp.Dispose()

                ' The event is raised after the editor is disposed, and any error in this handler
                ' is swallowed.
                RaiseEvent ListView完成编辑(k.ValueCacheB, k.ValueCacheC, k.ValueCacheA)

            Catch

            End Try

        End Sub

        Private Sub OnEditorKeyDown(ByVal b As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            Dim kz As Control = b
            If kz Is Nothing Then Return

            ' Enter only disposes the editor; the cell text is written back solely by the
            ' lost-focus handler.
            If e.KeyCode = Keys.Enter Then
                kz.Dispose()

            End If
        End Sub


#End Region
#Region "列序号"
        Public Function 列序号(ByVal LvSubItm As ListViewItem.ListViewSubItem, ByVal LV As ListView _
                           ) As Integer

            Dim m2 As Integer
            Dim m3 As Integer
            Dim t As Rectangle
            ' Column widths are summed left to right until a span contains the subitem's X. For
            ' example, with widths 50 and 80 and X = 60, column 0 spans 0 to 49, and 60 falls in
            ' column 1's span of 50 to 129.
            For i2 As Integer = 0 To LV.Columns.Count - 1

                t = LvSubItm.Bounds
                m3 = t.X

                If m3 >= m2 AndAlso m3 < m2 + LV.Columns(i2).Width Then
                    Return i2
                Else
                    m2 += LV.Columns(i2).Width
                End If

            Next
            ' An X beyond the total width of all columns yields -1.
            Return -1
        End Function


#End Region

#End Region
    End Module

End Namespace

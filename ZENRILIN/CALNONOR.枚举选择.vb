' Writes the enum value named by a sender control's text into a bound property or field, then
' signals that the edit finished.
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Web.UI.WebControls
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports ZENRILIN.CT图形图像
Imports ZENRILIN.DS脚本

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

    ''' <summary>
    ''' Tag must hold an object array whose first item is the binding and whose second is the link
    ''' edit passed on with the event.
    ''' </summary>
    Private Sub ApplyBinding(b As Object, e As EventArgs)
        Try
            If b.Tag IsNot Nothing Then
                Dim a = CType(b.Tag, Object())
                Dim bind = CType(a(0), 变量绑定类.Value)
                ' A false _isActive means the bound member is a property; otherwise it is a field.
                If Not bind._isActive Then
                    Dim p = DirectCast(bind.Member, Reflection.PropertyInfo)
                    ' Enum.Parse accepts a member name or number and throws on unmatched text.
                    p.SetValue(bind.Target, [Enum].Parse(p.PropertyType, CStr(b.Text)), Nothing)
                Else
                    Dim f = DirectCast(bind.Member, Reflection.FieldInfo)
                    f.SetValue(bind.Target, [Enum].Parse(f.FieldType, CStr(b.Text)))
                End If
                ' Only manual update mode registers the binding after the write.
                If _updateMode = 更新方式.手动 Then
                    Bindings.Register(bind)
                End If
                ' Skipped when parsing or setting throws; the error is shown to the user instead.
                RaiseEvent 完成变量编辑(CType(a(1), CT图形图像.彩色文字图像.链接编辑))
            End If
        Catch ex As Exception
            Global.System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
End Namespace

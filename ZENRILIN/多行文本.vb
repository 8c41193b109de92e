' A property-grid editor that edits a string in a scrollable multiline text box shown as a
' drop-down; GetEditStyle asks for the drop-down style and EditValue builds the box and returns
' its text.
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel

Namespace ZENRILIN
Friend Class 多行文本
    Inherits UITypeEditor
    Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Try
            Dim editorService As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            ' Non-string values, or a missing editor service, fall through and are returned
            ' unchanged.
            If editorService IsNot Nothing AndAlso TypeOf value Is String Then
                Dim str As New TextBox()
                str.Multiline = True
                str.ScrollBars = ScrollBars.Both
                str.Width = 130
                str.Height = 200
                str.Text = CStr(value)
                ' DropDownControl waits until the drop-down closes, so the text read next holds
                ' the user's edit.
                editorService.DropDownControl(str)
                Return str.Text
            End If
        Catch e As Exception
            Return value
        End Try
        Return value
    End Function

End Class
End Namespace

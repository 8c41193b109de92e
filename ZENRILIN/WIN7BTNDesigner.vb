' Takes the listed property names, among them Font, Text and the 说明 note, out of the designer's
' property grid for controls that use this designer.
Namespace ZENRILIN
Public Class WIN7BTNDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner
    Dim propertyList As String() = {
       "Font",
       "ForeColor",
        "BackColor",
        "Text",
        "Cursor", "ContextMenuStrip", "Enabled",
           "说明", "", "", "", "", "", "", "", "", "", "", ""}
    Public Sub New()
    End Sub
    Protected Overrides Sub PostFilterProperties(ByVal properties As IDictionary)
        Dim pNames As String() = propertyList
        For Each propertyName As String In pNames
            properties.Remove(propertyName)
        Next
        MyBase.PostFilterProperties(properties)
    End Sub
End Class
End Namespace

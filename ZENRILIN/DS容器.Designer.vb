Namespace ZENRILIN
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DS容器
	Inherits System.Windows.Forms.Panel

	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal b As Boolean)
		Try
			If b Then
				If components IsNot Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(b)
		End Try
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		SuspendLayout()
		BackColor = Color.Transparent
		Name = "DS容器"
		ResumeLayout(False)

	End Sub
End Class
End Namespace

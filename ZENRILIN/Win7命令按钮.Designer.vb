Namespace ZENRILIN
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Win7命令按钮
    Inherits System.Windows.Forms.Button

    'UserControl 重写 Dispose，以清理组件列表。
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'Win7命令按钮
        '
        Me.Name = ""
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace

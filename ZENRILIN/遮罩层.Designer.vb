Imports System.ComponentModel
Namespace ZENRILIN
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class 遮罩层
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    Private components As IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        ''
        ''遮罩层
        ''
        SuspendLayout()
        AutoScaleDimensions = New SizeF(6.0!, 12.0!)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(28, 10)
        DoubleBuffered = True
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        KeyPreview = True
        Name = ""
        ShowIcon = False
        ShowInTaskbar = False
        ResumeLayout(False)

    End Sub

End Class
End Namespace

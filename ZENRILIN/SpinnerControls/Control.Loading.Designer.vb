Namespace SpinnerControls
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class SpinnerControl
        Inherits System.Windows.Forms.UserControl

        '组件覆盖 Dispose 以清理组件列表。
        ''' <summary> 
        '''  释放所有正在使用的资源
        ''' </summary> 
        ''' <param name="b"></param> 
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal b As Boolean)
            Try
                If b AndAlso (Not components Is Nothing) Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(b)
            End Try
        End Sub

        Private components As System.ComponentModel.IContainer

        'Component Designer生成的代码
        '不要使用代码编辑器修改
        '此方法的内容
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'Loading
            '
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.BackColor = System.Drawing.Color.Transparent
            Me.DoubleBuffered = True
            Me.MaximumSize = New System.Drawing.Size(16, 16)
            Me.MinimumSize = New System.Drawing.Size(16, 16)
            Me.Name = "Loading"
            Me.Size = New System.Drawing.Size(16, 16)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace

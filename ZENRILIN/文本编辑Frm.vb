Namespace ZENRILIN
    ''' <summary>
    ''' The dialog 文本编辑器 (神扩展/神扩展.编辑器对话框.vb) shows: a description, a text box for typing and a drop-down of
    ''' choices (候选项), with a check box that switches between them, and OK/Cancel.
    ''' </summary>
    Friend Class 文本编辑Frm
        Inherits Form

        Friend ReadOnly 说明标签 As New Label With {.Dock = DockStyle.Top, .AutoSize = False, .Height = 40}
        Friend ReadOnly 文本框 As New TextBox With {.Dock = DockStyle.Top}
        Friend ReadOnly 下拉框 As New ComboBox With {.Dock = DockStyle.Top}
        Friend ReadOnly 手动输入复选框 As New CheckBox With {.Dock = DockStyle.Top, .Text = "手动输入", .Visible = False}
        Private ReadOnly 确定按钮 As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        Private ReadOnly 取消按钮 As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}

        Public Property IsReadOnly As Boolean

        ''' <summary>
        ''' The choices of the drop-down.
        ''' </summary>
        Friend ReadOnly Property 候选项 As ComboBox.ObjectCollection
            Get
                Return 下拉框.Items
            End Get
        End Property

        Public Sub New()
            Text = "文本编辑"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(320, 150)
            Controls.AddRange(New Control() {手动输入复选框, 下拉框, 文本框, 说明标签, 取消按钮, 确定按钮})
            AcceptButton = 确定按钮
            CancelButton = 取消按钮
            AddHandler 手动输入复选框.CheckedChanged, Sub() 刷新界面()
        End Sub

        ''' <summary>
        ''' Shows the drop-down when there are choices and typing is off, else the text box.
        ''' </summary>
        Friend Sub 刷新界面()
            Dim 选择 As Boolean = 候选项.Count <> 0 AndAlso Not 手动输入复选框.Checked
            下拉框.Visible = 选择
            文本框.Visible = Not 选择
            文本框.ReadOnly = IsReadOnly
            下拉框.Enabled = Not IsReadOnly
        End Sub
    End Class
End Namespace

Namespace ZENRILIN
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.按钮1 = New ZENRILIN.Win7命令按钮()
        Me.按钮2 = New ZENRILIN.Win7命令按钮()
        Me.CALNONOR1 = New ZENRILIN.CALNONOR()
        Me.DS容器1 = New ZENRILIN.DS容器()
        Me.CALNONOR2 = New ZENRILIN.CALNONOR()
        Me.CALNONOR3 = New ZENRILIN.CALNONOR()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.CALNONOR4 = New ZENRILIN.CALNONOR()
        Me.DS水平线1 = New ZENRILIN.DS水平线()
        Me.按钮3 = New ZENRILIN.Win7命令按钮()
        Me.按钮4 = New ZENRILIN.Win7命令按钮()
        Me.文本框1 = New System.Windows.Forms.TextBox()
        Me.文本框2 = New System.Windows.Forms.TextBox()
        Me.文本框3 = New System.Windows.Forms.TextBox()
        Me.文本框4 = New System.Windows.Forms.TextBox()
        Me.CALNONOR5 = New ZENRILIN.CALNONOR()
        Me.CALNONOR6 = New ZENRILIN.CALNONOR()
        Me.DS水平线2 = New ZENRILIN.DS水平线()
        Me.DS容器2 = New ZENRILIN.DS容器()
        Me.CALNONOR7 = New ZENRILIN.CALNONOR()
        Me.CALNONOR8 = New ZENRILIN.CALNONOR()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.DS容器1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.DS容器2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ItemSize = New System.Drawing.Size(70, 5)
        Me.TabControl1.Location = New System.Drawing.Point(20, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(446, 332)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Controls.Add(Me.按钮1)
        Me.TabPage1.Controls.Add(Me.按钮2)
        Me.TabPage1.Controls.Add(Me.CALNONOR1)
        Me.TabPage1.Controls.Add(Me.DS容器1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 9)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(438, 319)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(248, 254)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(141, 45)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(248, 190)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(141, 45)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        '按钮1
        '
        Me.按钮1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.按钮1.Location = New System.Drawing.Point(30, 245)
        Me.按钮1.Name = "按钮1"
        Me.按钮1.Size = New System.Drawing.Size(381, 54)
        Me.按钮1.TabIndex = 2
        Me.按钮1.Text = "按钮1"
        Me.按钮1.SetImage(Nothing)
        Me.按钮1.说明 = "说明1"
        '
        '按钮2
        '
        Me.按钮2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.按钮2.Location = New System.Drawing.Point(30, 182)
        Me.按钮2.Name = "按钮2"
        Me.按钮2.Size = New System.Drawing.Size(381, 54)
        Me.按钮2.TabIndex = 2
        Me.按钮2.Text = "按钮2"
        Me.按钮2.SetImage(Nothing)
        Me.按钮2.说明 = "说明2"
        '
        'CALNONOR1
        '
        Me.CALNONOR1.BackColor = System.Drawing.Color.Transparent
        Me.CALNONOR1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CALNONOR1.Location = New System.Drawing.Point(3, 73)
        Me.CALNONOR1.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.CALNONOR1.Name = "CALNONOR1"
        Me.CALNONOR1.Size = New System.Drawing.Size(432, 92)
        Me.CALNONOR1.TabIndex = 1
        Me.CALNONOR1.Text = resources.GetString("CALNONOR1.文本")
        Me.CALNONOR1.SetMouseLocation(New System.Drawing.Point(0, 5))
        Me.CALNONOR1.SetUpdateMode(CALNONOR.更新方式.手动)
        Me.CALNONOR1.阴影 = False
        Me.CALNONOR1.TextRendering = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.CALNONOR1.Zoom = 1.0!
        Me.CALNONOR1.Selectable = False
        Me.CALNONOR1.AutoWrap = True
        Me.CALNONOR1.TextAlignment = 4
        Me.CALNONOR1.SetImage(Nothing)
        Me.CALNONOR1.Padding.Bottom = 0
        Me.CALNONOR1.Padding.Left = 0
        Me.CALNONOR1.Padding.Right = 0
        Me.CALNONOR1.Padding.Top = 0
        Me.CALNONOR1.圆角.BottomLeft = 0
        Me.CALNONOR1.圆角.BottomRight = 0
        Me.CALNONOR1.圆角.TopLeft = 0
        Me.CALNONOR1.圆角.TopRight = 0
        Me.CALNONOR1.边框宽度 = 1.0!
        Me.CALNONOR1.UnderlineStyle = CT图形图像.彩色文字图像._下划线.鼠标悬浮时显示
        Me.CALNONOR1.首行缩进 = 1
        '
        'DS容器1
        '
        Me.DS容器1.BackColor = System.Drawing.Color.Transparent
        Me.DS容器1.Controls.Add(Me.CALNONOR2)
        Me.DS容器1.Controls.Add(Me.CALNONOR3)
        Me.DS容器1.Controls.Add(Me.Label1)
        Me.DS容器1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DS容器1.Location = New System.Drawing.Point(3, 3)
        Me.DS容器1.Name = "DS容器1"
        Me.DS容器1.Size = New System.Drawing.Size(432, 70)
        Me.DS容器1.TabIndex = 0
        Me.DS容器1.SetOffset(New System.Drawing.Point(0, 0))
        Me.DS容器1.SetImage(Nothing)
        Me.DS容器1.圆角.BottomLeft = 0
        Me.DS容器1.圆角.BottomRight = 0
        Me.DS容器1.圆角.TopLeft = 0
        Me.DS容器1.圆角.TopRight = 0
        Me.DS容器1.渐变起始色 = System.Drawing.Color.Empty
        Me.DS容器1.GradientColor = System.Drawing.Color.Empty
        Me.DS容器1.边框宽度 = 1.0!
        '
        'CALNONOR2
        '
        Me.CALNONOR2.BackColor = System.Drawing.Color.Transparent
        Me.CALNONOR2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CALNONOR2.Location = New System.Drawing.Point(66, 29)
        Me.CALNONOR2.Name = "CALNONOR2"
        Me.CALNONOR2.Size = New System.Drawing.Size(366, 41)
        Me.CALNONOR2.TabIndex = 1
        Me.CALNONOR2.Text = "CALNONOR2"
        Me.CALNONOR2.SetMouseLocation(New System.Drawing.Point(0, 5))
        Me.CALNONOR2.SetUpdateMode(CALNONOR.更新方式.手动)
        Me.CALNONOR2.阴影 = False
        Me.CALNONOR2.TextRendering = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.CALNONOR2.Zoom = 1.0!
        Me.CALNONOR2.Selectable = False
        Me.CALNONOR2.SetImage(Nothing)
        Me.CALNONOR2.Padding.Bottom = 0
        Me.CALNONOR2.Padding.Left = 0
        Me.CALNONOR2.Padding.Right = 0
        Me.CALNONOR2.Padding.Top = 0
        Me.CALNONOR2.圆角.BottomLeft = 0
        Me.CALNONOR2.圆角.BottomRight = 0
        Me.CALNONOR2.圆角.TopLeft = 0
        Me.CALNONOR2.圆角.TopRight = 0
        Me.CALNONOR2.边框宽度 = 1.0!
        '
        'CALNONOR3
        '
        Me.CALNONOR3.BackColor = System.Drawing.Color.Transparent
        Me.CALNONOR3.Dock = System.Windows.Forms.DockStyle.Top
        Me.CALNONOR3.Font = New System.Drawing.Font("微软雅黑", 12.0!)
        Me.CALNONOR3.ForeColor = System.Drawing.Color.FromArgb(0, 51, 153)
        Me.CALNONOR3.Location = New System.Drawing.Point(66, 0)
        Me.CALNONOR3.Name = "CALNONOR3"
        Me.CALNONOR3.Size = New System.Drawing.Size(366, 29)
        Me.CALNONOR3.TabIndex = 1
        Me.CALNONOR3.Text = "CALNONOR3"
        Me.CALNONOR3.SetMouseLocation(New System.Drawing.Point(0, 5))
        Me.CALNONOR3.SetUpdateMode(CALNONOR.更新方式.手动)
        Me.CALNONOR3.阴影 = False
        Me.CALNONOR3.TextRendering = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.CALNONOR3.Zoom = 1.0!
        Me.CALNONOR3.Selectable = False
        Me.CALNONOR3.AutoWrap = True
        Me.CALNONOR3.SetImage(Nothing)
        Me.CALNONOR3.Padding.Bottom = 0
        Me.CALNONOR3.Padding.Left = 0
        Me.CALNONOR3.Padding.Right = 0
        Me.CALNONOR3.Padding.Top = 0
        Me.CALNONOR3.圆角.BottomLeft = 0
        Me.CALNONOR3.圆角.BottomRight = 0
        Me.CALNONOR3.圆角.TopLeft = 0
        Me.CALNONOR3.圆角.TopRight = 0
        Me.CALNONOR3.边框宽度 = 1.0!
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Image = My.Resources.图标
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.MaximumSize = New System.Drawing.Size(66, 67)
        Me.Label1.MinimumSize = New System.Drawing.Size(66, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 67)
        Me.Label1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Button4)
        Me.TabPage2.Controls.Add(Me.Button3)
        Me.TabPage2.Controls.Add(Me.CALNONOR4)
        Me.TabPage2.Controls.Add(Me.DS水平线1)
        Me.TabPage2.Controls.Add(Me.按钮3)
        Me.TabPage2.Controls.Add(Me.按钮4)
        Me.TabPage2.Controls.Add(Me.文本框4)
        Me.TabPage2.Controls.Add(Me.文本框3)
        Me.TabPage2.Controls.Add(Me.文本框2)
        Me.TabPage2.Controls.Add(Me.文本框1)
        Me.TabPage2.Controls.Add(Me.CALNONOR5)
        Me.TabPage2.Controls.Add(Me.CALNONOR6)
        Me.TabPage2.Controls.Add(Me.DS水平线2)
        Me.TabPage2.Controls.Add(Me.DS容器2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 9)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(438, 319)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(324, 273)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(79, 26)
        Me.Button4.TabIndex = 12
        Me.Button4.Text = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(277, 228)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(90, 32)
        Me.Button3.TabIndex = 11
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'CALNONOR4
        '
        Me.CALNONOR4.BackColor = System.Drawing.Color.Transparent
        Me.CALNONOR4.ForeColor = System.Drawing.Color.Gray
        Me.CALNONOR4.Location = New System.Drawing.Point(31, 173)
        Me.CALNONOR4.Name = "CALNONOR4"
        Me.CALNONOR4.Size = New System.Drawing.Size(163, 24)
        Me.CALNONOR4.TabIndex = 10
        Me.CALNONOR4.Text = "CALNONOR4"
        Me.CALNONOR4.AutoSize2 = False
        Me.CALNONOR4.SetMouseLocation(New System.Drawing.Point(0, 5))
        Me.CALNONOR4.SetUpdateMode(CALNONOR.更新方式.手动)
        Me.CALNONOR4.阴影 = False
        Me.CALNONOR4.TextRendering = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.CALNONOR4.Zoom = 1.0!
        Me.CALNONOR4.Selectable = False
        Me.CALNONOR4.SetImage(Nothing)
        Me.CALNONOR4.Padding.Bottom = 0
        Me.CALNONOR4.Padding.Left = 0
        Me.CALNONOR4.Padding.Right = 0
        Me.CALNONOR4.Padding.Top = 0
        Me.CALNONOR4.圆角.BottomLeft = 0
        Me.CALNONOR4.圆角.BottomRight = 0
        Me.CALNONOR4.圆角.TopLeft = 0
        Me.CALNONOR4.圆角.TopRight = 0
        Me.CALNONOR4.边框宽度 = 1.0!
        '
        'DS水平线1
        '
        Me.DS水平线1.BackColor = System.Drawing.Color.Transparent
        Me.DS水平线1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DS水平线1.Location = New System.Drawing.Point(3, 209)
        Me.DS水平线1.Name = "DS水平线1"
        Me.DS水平线1.Size = New System.Drawing.Size(432, 1)
        Me.DS水平线1.TabIndex = 9
        Me.DS水平线1.LineColor = System.Drawing.Color.FromArgb(200, 200, 200)
        '
        '按钮3
        '
        Me.按钮3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.按钮3.Location = New System.Drawing.Point(26, 267)
        Me.按钮3.Name = "按钮3"
        Me.按钮3.Size = New System.Drawing.Size(381, 42)
        Me.按钮3.TabIndex = 5
        Me.按钮3.Text = "按钮3"
        Me.按钮3.SetImage(Nothing)
        '
        '按钮4
        '
        Me.按钮4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.按钮4.Location = New System.Drawing.Point(26, 219)
        Me.按钮4.Name = "按钮4"
        Me.按钮4.Size = New System.Drawing.Size(381, 42)
        Me.按钮4.TabIndex = 4
        Me.按钮4.Text = "按钮4"
        Me.按钮4.SetImage(Nothing)
        '
        '文本框4
        '
        Me.文本框4.Font = New System.Drawing.Font("微软雅黑", 11.0!)
        Me.文本框4.Location = New System.Drawing.Point(334, 140)
        Me.文本框4.MaxLength = 4
        Me.文本框4.Name = "文本框4"
        Me.文本框4.Size = New System.Drawing.Size(70, 27)
        Me.文本框4.TabIndex = 3
        Me.文本框4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '文本框3
        '
        Me.文本框3.Font = New System.Drawing.Font("微软雅黑", 11.0!)
        Me.文本框3.Location = New System.Drawing.Point(233, 140)
        Me.文本框3.MaxLength = 4
        Me.文本框3.Name = "文本框3"
        Me.文本框3.Size = New System.Drawing.Size(70, 27)
        Me.文本框3.TabIndex = 2
        Me.文本框3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '文本框2
        '
        Me.文本框2.Font = New System.Drawing.Font("微软雅黑", 11.0!)
        Me.文本框2.Location = New System.Drawing.Point(132, 140)
        Me.文本框2.MaxLength = 4
        Me.文本框2.Name = "文本框2"
        Me.文本框2.Size = New System.Drawing.Size(70, 27)
        Me.文本框2.TabIndex = 1
        Me.文本框2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        '文本框1
        '
        Me.文本框1.Font = New System.Drawing.Font("微软雅黑", 11.0!)
        Me.文本框1.Location = New System.Drawing.Point(31, 140)
        Me.文本框1.MaxLength = 4
        Me.文本框1.Name = "文本框1"
        Me.文本框1.Size = New System.Drawing.Size(70, 27)
        Me.文本框1.TabIndex = 0
        Me.文本框1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CALNONOR5
        '
        Me.CALNONOR5.BackColor = System.Drawing.Color.Transparent
        Me.CALNONOR5.Location = New System.Drawing.Point(70, 115)
        Me.CALNONOR5.Name = "CALNONOR5"
        Me.CALNONOR5.Size = New System.Drawing.Size(343, 3)
        Me.CALNONOR5.TabIndex = 4
        Me.CALNONOR5.Text = "CALNONOR5"
        Me.CALNONOR5.SetMouseLocation(New System.Drawing.Point(0, 0))
        Me.CALNONOR5.SetUpdateMode(CALNONOR.更新方式.手动)
        Me.CALNONOR5.阴影 = False
        Me.CALNONOR5.TextRendering = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.CALNONOR5.Zoom = 1.0!
        Me.CALNONOR5.Selectable = False
        Me.CALNONOR5.AutoWrap = True
        Me.CALNONOR5.SetImage(Nothing)
        Me.CALNONOR5.Padding.Bottom = 0
        Me.CALNONOR5.Padding.Left = 0
        Me.CALNONOR5.Padding.Right = 0
        Me.CALNONOR5.Padding.Top = 0
        Me.CALNONOR5.圆角.BottomLeft = 0
        Me.CALNONOR5.圆角.BottomRight = 0
        Me.CALNONOR5.圆角.TopLeft = 0
        Me.CALNONOR5.圆角.TopRight = 0
        Me.CALNONOR5.边框宽度 = 1.0!
        Me.CALNONOR5.UnderlineStyle = CT图形图像.彩色文字图像._下划线.鼠标悬浮时显示
        '
        'CALNONOR6
        '
        Me.CALNONOR6.BackColor = System.Drawing.Color.Transparent
        Me.CALNONOR6.Dock = System.Windows.Forms.DockStyle.Top
        Me.CALNONOR6.Font = New System.Drawing.Font("微软雅黑", 12.0!)
        Me.CALNONOR6.ForeColor = System.Drawing.Color.FromArgb(0, 51, 153)
        Me.CALNONOR6.Location = New System.Drawing.Point(3, 74)
        Me.CALNONOR6.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.CALNONOR6.Name = "CALNONOR6"
        Me.CALNONOR6.Size = New System.Drawing.Size(432, 135)
        Me.CALNONOR6.TabIndex = 2
        Me.CALNONOR6.Text = "CALNONOR6"
        Me.CALNONOR6.SetMouseLocation(New System.Drawing.Point(15, 20))
        Me.CALNONOR6.SetUpdateMode(CALNONOR.更新方式.手动)
        Me.CALNONOR6.阴影 = False
        Me.CALNONOR6.TextRendering = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.CALNONOR6.Zoom = 1.0!
        Me.CALNONOR6.Selectable = False
        Me.CALNONOR6.TextAlignment = 4
        Me.CALNONOR6.SetImage(Nothing)
        Me.CALNONOR6.Padding.Bottom = 0
        Me.CALNONOR6.Padding.Left = 0
        Me.CALNONOR6.Padding.Right = 0
        Me.CALNONOR6.Padding.Top = 0
        Me.CALNONOR6.圆角.BottomLeft = 0
        Me.CALNONOR6.圆角.BottomRight = 0
        Me.CALNONOR6.圆角.TopLeft = 0
        Me.CALNONOR6.圆角.TopRight = 0
        Me.CALNONOR6.边框宽度 = 1.0!
        Me.CALNONOR6.UnderlineStyle = CT图形图像.彩色文字图像._下划线.鼠标悬浮时显示
        Me.CALNONOR6.首行缩进 = 1
        '
        'DS水平线2
        '
        Me.DS水平线2.BackColor = System.Drawing.Color.Transparent
        Me.DS水平线2.Dock = System.Windows.Forms.DockStyle.Top
        Me.DS水平线2.Location = New System.Drawing.Point(3, 73)
        Me.DS水平线2.Name = "DS水平线2"
        Me.DS水平线2.Size = New System.Drawing.Size(432, 1)
        Me.DS水平线2.TabIndex = 3
        Me.DS水平线2.LineColor = System.Drawing.Color.FromArgb(200, 200, 200)
        '
        'DS容器2
        '
        Me.DS容器2.BackColor = System.Drawing.Color.Transparent
        Me.DS容器2.Controls.Add(Me.CALNONOR7)
        Me.DS容器2.Controls.Add(Me.CALNONOR8)
        Me.DS容器2.Controls.Add(Me.Label2)
        Me.DS容器2.Dock = System.Windows.Forms.DockStyle.Top
        Me.DS容器2.Location = New System.Drawing.Point(3, 3)
        Me.DS容器2.Name = "DS容器2"
        Me.DS容器2.Size = New System.Drawing.Size(432, 70)
        Me.DS容器2.TabIndex = 1
        Me.DS容器2.SetOffset(New System.Drawing.Point(0, 0))
        Me.DS容器2.SetImage(Nothing)
        Me.DS容器2.圆角.BottomLeft = 0
        Me.DS容器2.圆角.BottomRight = 0
        Me.DS容器2.圆角.TopLeft = 0
        Me.DS容器2.圆角.TopRight = 0
        Me.DS容器2.渐变起始色 = System.Drawing.Color.Empty
        Me.DS容器2.GradientColor = System.Drawing.Color.Empty
        Me.DS容器2.边框宽度 = 1.0!
        '
        'CALNONOR7
        '
        Me.CALNONOR7.BackColor = System.Drawing.Color.Transparent
        Me.CALNONOR7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CALNONOR7.Location = New System.Drawing.Point(66, 3)
        Me.CALNONOR7.Name = "CALNONOR7"
        Me.CALNONOR7.Size = New System.Drawing.Size(366, 67)
        Me.CALNONOR7.TabIndex = 1
        Me.CALNONOR7.Text = "CALNONOR2"
        Me.CALNONOR7.SetMouseLocation(New System.Drawing.Point(0, 5))
        Me.CALNONOR7.SetUpdateMode(CALNONOR.更新方式.手动)
        Me.CALNONOR7.阴影 = False
        Me.CALNONOR7.TextRendering = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.CALNONOR7.Zoom = 1.0!
        Me.CALNONOR7.Selectable = False
        Me.CALNONOR7.SetImage(Nothing)
        Me.CALNONOR7.Padding.Bottom = 0
        Me.CALNONOR7.Padding.Left = 0
        Me.CALNONOR7.Padding.Right = 0
        Me.CALNONOR7.Padding.Top = 0
        Me.CALNONOR7.圆角.BottomLeft = 0
        Me.CALNONOR7.圆角.BottomRight = 0
        Me.CALNONOR7.圆角.TopLeft = 0
        Me.CALNONOR7.圆角.TopRight = 0
        Me.CALNONOR7.边框宽度 = 1.0!
        '
        'CALNONOR8
        '
        Me.CALNONOR8.BackColor = System.Drawing.Color.Transparent
        Me.CALNONOR8.Dock = System.Windows.Forms.DockStyle.Top
        Me.CALNONOR8.Font = New System.Drawing.Font("微软雅黑", 12.0!)
        Me.CALNONOR8.ForeColor = System.Drawing.Color.FromArgb(0, 51, 153)
        Me.CALNONOR8.Location = New System.Drawing.Point(66, 0)
        Me.CALNONOR8.Name = "CALNONOR8"
        Me.CALNONOR8.Size = New System.Drawing.Size(366, 3)
        Me.CALNONOR8.TabIndex = 1
        Me.CALNONOR8.Text = "CALNONOR8"
        Me.CALNONOR8.SetMouseLocation(New System.Drawing.Point(0, 5))
        Me.CALNONOR8.SetUpdateMode(CALNONOR.更新方式.手动)
        Me.CALNONOR8.阴影 = False
        Me.CALNONOR8.TextRendering = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        Me.CALNONOR8.Zoom = 1.0!
        Me.CALNONOR8.Selectable = False
        Me.CALNONOR8.AutoWrap = True
        Me.CALNONOR8.SetImage(Nothing)
        Me.CALNONOR8.Padding.Bottom = 0
        Me.CALNONOR8.Padding.Left = 0
        Me.CALNONOR8.Padding.Right = 0
        Me.CALNONOR8.Padding.Top = 0
        Me.CALNONOR8.圆角.BottomLeft = 0
        Me.CALNONOR8.圆角.BottomRight = 0
        Me.CALNONOR8.圆角.TopLeft = 0
        Me.CALNONOR8.圆角.TopRight = 0
        Me.CALNONOR8.边框宽度 = 1.0!
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.MaximumSize = New System.Drawing.Size(66, 67)
        Me.Label2.MinimumSize = New System.Drawing.Size(66, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 67)
        Me.Label2.TabIndex = 0
        '
        'MainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(486, 352)
        Me.Controls.Add(Me.TabControl1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("微软雅黑", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.Padding = New System.Windows.Forms.Padding(20, 10, 20, 10)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZENRILIN 正版校验"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.DS容器1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.DS容器2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents 按钮1 As ZENRILIN.Win7命令按钮
    Friend WithEvents 按钮2 As ZENRILIN.Win7命令按钮
    Friend WithEvents CALNONOR1 As ZENRILIN.CALNONOR
    Friend WithEvents DS容器1 As ZENRILIN.DS容器
    Friend WithEvents CALNONOR2 As ZENRILIN.CALNONOR
    Friend WithEvents CALNONOR3 As ZENRILIN.CALNONOR
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents CALNONOR4 As ZENRILIN.CALNONOR
    Friend WithEvents DS水平线1 As ZENRILIN.DS水平线
    Friend WithEvents 按钮3 As ZENRILIN.Win7命令按钮
    Friend WithEvents 按钮4 As ZENRILIN.Win7命令按钮
    Friend WithEvents 文本框1 As System.Windows.Forms.TextBox
    Friend WithEvents 文本框2 As System.Windows.Forms.TextBox
    Friend WithEvents 文本框3 As System.Windows.Forms.TextBox
    Friend WithEvents 文本框4 As System.Windows.Forms.TextBox
    Friend WithEvents CALNONOR5 As ZENRILIN.CALNONOR
    Friend WithEvents CALNONOR6 As ZENRILIN.CALNONOR
    Friend WithEvents DS水平线2 As ZENRILIN.DS水平线
    Friend WithEvents DS容器2 As ZENRILIN.DS容器
    Friend WithEvents CALNONOR7 As ZENRILIN.CALNONOR
    Friend WithEvents CALNONOR8 As ZENRILIN.CALNONOR
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace

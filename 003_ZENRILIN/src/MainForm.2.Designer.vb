Namespace ZENRILIN
Partial Friend Class MainForm
    Inherits Form

    Friend WithEvents Win7命令按钮2 As Win7命令按钮
    Friend WithEvents Win7命令按钮1 As Win7命令按钮
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox1 As TextBox
End Class
End Namespace

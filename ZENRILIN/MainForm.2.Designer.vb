Namespace ZENRILIN
Partial Friend Class MainForm
    Inherits Form

    Friend WithEvents Win7命令按钮2 As Win7命令按钮
    Friend WithEvents Win7命令按钮1 As Win7命令按钮
    Friend WithEvents Timer1 As New System.Timers.Timer(1000)
End Class
End Namespace

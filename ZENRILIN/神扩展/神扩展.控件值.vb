Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' One property value of a control, as 导出控件属性到Json writes it and 导入Json到控件属性 sets it back.
    ''' </summary>
    Partial Public Class 控件值

        Public Sub New()
        End Sub

        ''' <summary>the current value of the property 属性名 of 控件</summary>
        Public Sub New(控件 As Control, 属性名 As String)
            控件名称 = 控件.Name
            Me.属性名 = 属性名
            值 = 控件.GetType().GetProperty(属性名).GetValue(控件)
        End Sub

        ''' <summary>sets the value on the control of that name within 父控件 (or 父控件 itself)</summary>
        Public Sub 设置控件属性(父控件 As Control)
            Dim 控件 = If(父控件.Name = 控件名称, 父控件, 父控件.Controls.Find(控件名称, True).FirstOrDefault())
            If 控件 Is Nothing Then Return
            Dim 属性 = 控件.GetType().GetProperty(属性名)
            属性.SetValue(控件, Convert.ChangeType(值, 属性.PropertyType))
        End Sub

    End Class

End Module
End Namespace

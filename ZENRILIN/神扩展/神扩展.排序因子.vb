Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    Partial Friend Structure 排序因子
        ''' <summary>
        ''' The item's position in the input and its sort key, as the 排序 routines (神扩展.委托执行与排序.vb,
        ''' 神扩展.行排序与快捷菜单.vb) make one.
        ''' </summary>
        Public Sub New(序号 As Integer, 数值 As Decimal)
            Me.序号 = 序号
            Me.数值 = 数值
        End Sub
    End Structure

End Module
End Namespace

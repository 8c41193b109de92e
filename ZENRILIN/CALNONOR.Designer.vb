Namespace ZENRILIN
Partial Class CALNONOR
    Inherits System.Windows.Forms.UserControl

    Partial Public NotInheritable Class 变量绑定类
        Inherits System.Collections.CollectionBase
        Implements System.Collections.Generic.IList(Of Value)

    End Class

    Public Enum 更新方式
        自动
        手动
    End Enum

End Class
End Namespace

' Event delegates of 控件, 反射 and 神扩展; signatures as their RaiseEvent calls pass them.
Namespace ZENRILIN
    Partial Public Class 控件
        Partial Public Class 文件拖放助手
            Public Delegate Sub 拖入文件EventHandler(控件 As Control, 文件列表 As String())
        End Class
    End Class

    Partial Public Class 反射
        Partial Public Class 对象监视器
            Public Delegate Sub 字段或属性值已更改EventHandler()
        End Class
    End Class
End Namespace

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展
        Public Delegate Sub ListView完成编辑EventHandler(列表 As ListView, 行 As ListViewItem, 单元格 As ListViewItem.ListViewSubItem)
    End Module
End Namespace

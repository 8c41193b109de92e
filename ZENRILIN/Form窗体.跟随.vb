Namespace ZENRILIN
Partial Public Class 控件

    Partial Public Class Form窗体

        ''' <summary>
        ''' 跟随窗体停靠在宿主窗体的哪个角
        ''' </summary>
        Public Enum 锚定方向
            左上
            右上
            右下
            左下
        End Enum

        ''' <summary>
        ''' 无边框窗体拖动边缘调整大小时的方向
        ''' </summary>
        Friend Enum ReSizeMode
            无
            左
            上
            右
            下
            左上
            右上
            左下
            右下
        End Enum

        ''' <summary>
        ''' 一个宿主窗体与跟随它移动的遮罩层窗体
        ''' </summary>
        Friend NotInheritable Class 窗体跟随信息
            Public 宿主窗体 As Form
            Public ReadOnly 遮罩层集合 As New List(Of Form)
            ''' <summary>
            ''' Same order and length as 遮罩层集合: entry I belongs to 遮罩层集合(I).
            ''' </summary>
            Public ReadOnly 对应Bounds集合 As New List(Of 跟随位置)
        End Class

        ''' <summary>
        ''' 一个跟随窗体停靠的角和它与该角的边距
        ''' </summary>
        Friend NotInheritable Class 跟随位置
            Public 宿主 As Form
            Public 锚定方向 As Form窗体.锚定方向
            Public 遮罩边距 As Padding
        End Class

    End Class

End Class
End Namespace

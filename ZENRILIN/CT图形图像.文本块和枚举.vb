' Holds the underline modes, a text block whose visibility change raises an Update event, and
' internal enums for arrow direction, rounded corners and tint mode.
Imports System.Drawing.Imaging

Namespace ZENRILIN
Partial Class CT图形图像
    Partial Public Class 彩色文字图像
        Public Enum _下划线
            始终显示 = 0
            始终隐藏 = 1
            鼠标悬浮时显示 = 2
        End Enum
        Public NotInheritable Class 文本块
            Friend Event Update(sender As 文本块)
            Public Property 可见 As Boolean
                Get
                    Return Me._isVisible
                End Get
                Set(value As Boolean)
                    ' Returning early on an unchanged value keeps Update from firing when nothing
                    ' changed.
                    If Me._isVisible = value Then Return
                    Me._isVisible = value
                    RaiseEvent Update(Me)
                End Set
            End Property
            Public ReadOnly Property 名称 As String '将来用来做按名访问
                Get
                    ' DirectCast throws if something other than a String has been stored in the
                    ' Friend field _name.
                    Return DirectCast(Me._name, String)
                End Get
            End Property
            Private _isVisible As Boolean = True
            Friend _name As Object = ""
        End Class
    End Class
    Friend Enum 三角箭头方向
        右 = 0
        上 = 1
        左 = 2
        下 = 3
    End Enum
    ''' <summary>
    ''' Single-bit values let corners be combined with Or, and 0 stands for all corners.
    ''' </summary>
    Friend Enum 圆角位置
        所有 = 0
        左上 = 1
        右上 = 2
        右下 = 4
        左下 = 8
    End Enum
    Friend Enum 染色模式
        覆盖 = 0
        填充 = 1
        叠加 = 2
    End Enum
End Class
End Namespace

' Members of CALNONOR and its 变量绑定类 that their files call but no file declares: the delayed
' hover raiser, the properties MainForm's designer sets, and the binding list's constructor and load.
Imports System.ComponentModel

Namespace ZENRILIN
    Partial Class CALNONOR

        ''' <summary>Raises 在对象上悬停 once for the item the pointer rests on (RaiseDelayedHover polls it).</summary>
        Private Sub RaiseHovers(信息 As 悬停信息)
            If 信息._isVisible Then Return
            信息._isVisible = True
            RaiseEvent 在对象上悬停(Me, 信息)
        End Sub

        <DefaultValue(False)>
        Public Property 阴影 As Boolean
            Get
                Return DSL.绘制阴影
            End Get
            Set(value As Boolean)
                DSL.绘制阴影 = value
                HandleLinkClick(New Point(-1, -1))
            End Set
        End Property

        ''' <summary>Corner radii and border width the designer sets; the label draws neither.</summary>
        <Browsable(False)>
        Public ReadOnly Property 圆角 As New 圆角半径
        Public Property 边框宽度 As Single = 1.0!
        Public Property 首行缩进 As Integer

        Partial Public NotInheritable Class 变量绑定类
            Friend Sub New(宿主 As Control)
                _stateHolder = 宿主
                _ignoredPropertyNames = New List(Of String)
                _items = New List(Of Object)
            End Sub

            ''' <summary>Binds anew the members named in _ignoredPropertyNames of every object added.</summary>
            Friend Sub 加载()
                List.Clear()
                For Each 实例 As Object In _items
                    BindProperties(实例)
                Next
            End Sub
        End Class

    End Class
End Namespace

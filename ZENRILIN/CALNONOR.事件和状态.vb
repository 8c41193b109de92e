' Exposes the control's public events, a lookup for named text blocks, a bindings property and
' get/set pairs over private fields for link text, underline and selection. Only SetSelected also
' forwards state through SelectionStateSetter, so selection changes need to go through it rather
' than the field.
Imports System.ComponentModel
Imports ZENRILIN.神扩展
Namespace ZENRILIN
    Partial Friend Class CALNONOR
        Inherits UserControl

        '请求图像
        Public Event 请求图像 As 请求图像EventHandler
        '文本更改
        Public Event 文本更改 As 文本更改EventHandler
        Public Event 点击链接 As 点击链接EventHandler
        Public Event 点击图像链接 As 点击图像链接EventHandler
        Public Event 在对象上悬停 As 在对象上悬停EventHandler
        Public Event 已从对象上移出鼠标 As 已从对象上移出鼠标EventHandler
        Public Event 鼠标移入对象 As 鼠标移入对象EventHandler

        ''' <summary>
        ''' Matches blocks of the 文本块 type only, comparing 名称 with value.
        ''' </summary>
        Public Function FindTextBlock(value As String) As CT图形图像.彩色文字图像.文本块
            ' When more than one block has the same name, the list helper decides which one is
            ' returned.
            Return DSL.块列表.第一个(Of CT图形图像.彩色文字图像.文本块)(
            Function(cx) cx.名称 = value)
        End Function

        ''' <summary>
        ''' Hides the property from the designer's property grid.
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property Bindings() As 变量绑定类
            Get
                ' Evaluated on every read, with this control and GetBinding passed to
                ' BindingObjectGetter.Invoke; nothing is cached here.
                Return BindingObjectGetter.Invoke(Me, BindingObjectGetter.GetBinding)
            End Get
        End Property

        Public Function GetLinkText() As String
            Return _linkText
        End Function

        Public Sub SetLinkText(value As String)
            _linkText = value
        End Sub

        Public Function GetUnderlined() As Boolean
            Return _isDrawing
        End Function

        Public Sub SetUnderlined(value As Boolean)
            _isDrawing = value
        End Sub

        Public Function GetSelected() As Boolean
            Return _isDirty
        End Function

        Public Sub SetSelected(value As Boolean)
            _isDirty = value
            ' The field is set first so the If sees the new value: when selected, the state read
            ' through SelectionStateReader is passed on, and when deselected, Nothing is passed.
            SelectionStateSetter.Invoke(Me, If(_isDirty, SelectionStateReader.Invoke(Me, SelectionStateReader.GetState), Nothing), SelectionStateSetter.SetState)
        End Sub

    End Class
End Namespace

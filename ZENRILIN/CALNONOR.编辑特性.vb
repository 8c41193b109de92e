' Defines, inside the CALNONOR user control, a value holder 变量 that renders its bound text wrapped
' in layers chosen by colour, visibility, check state and caption. It also defines a set of
' attribute classes that attach editing hints to properties and fields: a numeric range, a date
' format, a width, a height, a text size, a link to another type's member, and fixed member
' values. 变量绑定类 is a CollectionBase that also implements IList(Of Value) and keeps its own item
' list, ignored property names and a suspension flag.
Namespace ZENRILIN
    Partial Friend Class CALNONOR
        Inherits UserControl

        Partial Public NotInheritable Class 变量
            ''' <summary>
            ''' Fallback text for 值 while UserData is Nothing; every constructor sets it.
            ''' </summary>
            Friend NameValue As Object = ""
            ''' <summary>
            ''' Color.Empty means no colour. With a colour but no caption, 值 adds a separate RGB
            ''' opening and closing part; with a caption, the colour is folded into the caption part
            ''' instead.
            ''' </summary>
            Private _color As Color = Color.Empty
            Private _visible As Boolean = False
            Private _selected As Boolean = False
            Private _checkedState As Boolean = False
            ''' <summary>
            ''' Counts as present only when Len is non-zero, so Nothing and empty text behave alike.
            ''' </summary>
            Private _caption As Object = ""

            ''' <summary>
            ''' Builds opening parts in the order colour, visible, checked, caption, then the value,
            ''' then the closing parts in reverse. For example, with visible and checked set and no
            ''' colour or caption, the parts are visible-open, checked-open, value, checked-close,
            ''' visible-close.
            ''' </summary>
            Public Property 值 As String
                Get
                    Dim parts As New List(Of String)
                    Dim text As String
                    If _color <> Color.Empty AndAlso (_caption Is Nothing OrElse Len(_caption) = 0) Then
                        parts.Add(String.Format("", _color.R, _color.G, _color.B))
                    End If
                    If _visible Then parts.Add("")
                    If _checkedState Then parts.Add("")
                    If _caption IsNot Nothing AndAlso Len(_caption) <> 0 Then
                        text = String.Format("", _caption)
                        ' The caption part carries the colour itself, so the colour is never
                        ' emitted twice.
                        If _color <> Color.Empty Then
                            text = String.Format("", text, _color.R, _color.G, _color.B)
                        Else
                            text = String.Format("", text)
                        End If
                        parts.Add(text)
                    End If
                    ' UserData wins over NameValue once it is set; a bound value of another type
                    ' (a number, a date) shows as its text.
                    Dim valueText As String = CStr(If(UserData IsNot Nothing, UserData, String.Format("", NameValue)))
                    parts.Add(valueText)
                    ' These closings mirror the openings in reverse. Any change to an opening
                    ' condition must be repeated here, or the nesting no longer matches.
                    If _caption IsNot Nothing AndAlso Len(_caption) <> 0 Then parts.Add("")
                    If _checkedState Then parts.Add("")
                    If _visible Then parts.Add("")
                    If _color <> Color.Empty AndAlso (_caption Is Nothing OrElse Len(_caption) = 0) Then parts.Add("")
                    ' An empty separator makes the parts follow one another directly.
                    Return Join(parts.ToArray(), "")
                End Get
                Set(value As String)
                    ' Stores the raw text, not the wrapped form. Writing back what the getter
                    ' returned would wrap it a second time on the next read.
                    UserData = value
                    RaiseEvent Update()
                End Set
            End Property

            ''' <summary>
            ''' Same store as 值 but raises no Update.
            ''' </summary>
            Friend WriteOnly Property 值2 As String
                Set(value As String)
                    UserData = value
                End Set
            End Property

            Public Sub New(name As String)
                NameValue = name
            End Sub

            ''' <summary>
            ''' Because data goes to UserData, 值 shows data rather than name.
            ''' </summary>
            Public Sub New(name As String, data As String)
                NameValue = name
                UserData = data
            End Sub

            Sub New(name As String, color As Color)
                NameValue = name
                _color = color
            End Sub

            ''' <summary>
            ''' Makes a 变量 from a name, so a String can stand where a 变量 is expected.
            ''' </summary>
            Public Shared Widening Operator CType(source As String) As 变量
                Return New 变量(source)
            End Operator
        End Class

        <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False)>
        Public Class 数值
            Inherits Attribute
            Friend Minimum As Double
            Friend Maximum As Double
            Sub New(minValue As Double, maxValue As Double)
                Minimum = minValue
                Maximum = maxValue
            End Sub
        End Class

        <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False)>
        Public Class 日期格式
            Inherits Attribute
            Friend FormatText As Object

            Sub New(formatString As String)
                FormatText = formatString
            End Sub
        End Class

        <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False)>
        Public Class 控件宽度
            Inherits Attribute
            Friend Width As Integer
        End Class

        <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False)>
        Public Class 控件高度
            Inherits Attribute
            Friend Height As Integer
            Sub New(heightValue As Integer)
                Height = heightValue
            End Sub
        End Class

        <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False)>
        Public Class 文本
            Inherits Attribute
            ''' <summary>
            ''' The Integer argument widens to Single.
            ''' </summary>
            Friend Size As Single
            Sub New(sizeValue As Integer)
                Size = sizeValue
            End Sub
        End Class

        <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False)>
        Public Class DS标签链接编辑
            Inherits Attribute
            Friend LinkType As Type
            Friend LinkMember As Object
            ''' <summary>
            ''' True only through the parameterless constructor, which leaves LinkType and
            ''' LinkMember as Nothing; the typed constructor keeps it False.
            ''' </summary>
            Friend MultiSelect As Boolean = False '是否多选
            Friend Enabled As Boolean = True
            Public Sub New(editType As Type, memberName As String, Optional isEnabled As Boolean = True)
                LinkType = editType
                LinkMember = memberName
                Enabled = isEnabled
            End Sub
            Public Sub New()
                MultiSelect = True
            End Sub
        End Class

        ''' <summary>
        ''' AllowMultiple lets one member carry several name and value pairs, each with its own
        ''' Enabled flag.
        ''' </summary>
        <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=True)>
        Public NotInheritable Class 字段和属性值
            Inherits Attribute
            Public MemberName As Object
            Public MemberValue As Object
            Friend Enabled As Boolean = True
            Sub New(nameText As String, valueObject As Object, Optional isEnabled As Boolean = True)
                MemberName = nameText
                MemberValue = valueObject
                Enabled = isEnabled
            End Sub
        End Class

        Partial Public NotInheritable Class 变量绑定类
            Inherits CollectionBase
            Implements IList(Of Value)
            Private _stateHolder As Object
            Friend _ignoredPropertyNames As List(Of String)
            ''' <summary>
            ''' ReadOnly fixes only the list reference; its contents can still change.
            ''' </summary>
            Private ReadOnly _items As List(Of Object)
            Private _suspended As Boolean
        End Class
    End Class
End Namespace

' Declares three helper types nested in the control: an attribute that records a numeric range for
' a property or field, a holder for hover details that the control fills through its Friend
' fields, and a collection of 变量 items. The collection looks items up by name without regard to
' case. It subscribes to each added item's Update event, so a change to a single variable and a
' change to the membership both reach listeners through one ValueChanged event.
Imports System.ComponentModel

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

    <Serializable>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False)>
    Public Class 最小值和最大值 : Inherits Attribute
        Private _minValue As Single
        Public ReadOnly Property 最小值 As Single
            Get
                Return Me._minValue
            End Get
        End Property

        Private _maxValue As Single
        Public ReadOnly Property 最大值 As Single
            Get
                Return Me._maxValue
            End Get
        End Property

        ''' <summary>
        ''' Both bounds are stored exactly as passed, and no check is made that 最小值 is at most 最大值.
        ''' </summary>
        Public Sub New(ByVal 最小值 As Single, ByVal 最大值 As Single)
            Me._minValue = 0
            Me._maxValue = 100

            Me._minValue = 最小值
            Me._maxValue = 最大值
        End Sub
    End Class

    ''' <summary>
    ''' The Friend fields are written by code inside the assembly, while outside callers read them
    ''' through the Get methods and Text.
    ''' </summary>
    Public Class 悬停信息
        Friend _tag As Object

        Friend _location As Point

        Friend _bounds As Rectangle

        Friend _isVisible As Boolean = False

        Friend _text As Object = ""
        <DefaultValue("")>
        Public ReadOnly Property Text As String
            Get
                ' CType converts the stored object to a String with Visual Basic's conversion
                ' rules, so _text is meant to hold text.
                Return CType(Me._text, String)
            End Get
        End Property

        Public Function GetTag() As Object
            Return Me._tag
        End Function

        Public Function GetLocation() As Point
            Return Me._location
        End Function

        Public Function GetBounds() As Rectangle
            Return Me._bounds
        End Function

        Public Sub SetVisible(ByVal value As Boolean)
            Me._isVisible = value
        End Sub
    End Class

    Partial Public NotInheritable Class 变量集合 : Inherits CollectionBase : Implements IList(Of 变量)

        Public Event ValueChanged As ValueChangedEventHandler

        <Browsable(False)>
        Default Public Shadows Property Item(ByVal 名称 As String) As 变量
            Get
                ' Names are compared after ToLower, so "Speed" finds an item named "speed"; the
                ' first match in list order wins, and no match gives Nothing.
                For Each variable As 变量 In Me.InnerList
                    If variable.名称.ToLower = 名称.ToLower Then
                        Return variable
                    End If
                Next
                Return Nothing
            End Get
            Set(value As 变量)
                ' The replacement takes the old item's index, and its Update subscription moves
                ' from the old item to the new one. ValueChanged is raised once, and an unknown
                ' name leaves the list unchanged.
                For Each variable As 变量 In Me.InnerList
                    If variable.名称.ToLower = 名称.ToLower Then
                        Dim index As Integer = Me.InnerList.IndexOf(variable)
                        RemoveHandler variable.Update, AddressOf Me.OnVariableChanged
                        Me.InnerList.Item(index) = value
                        AddHandler value.Update, AddressOf Me.OnVariableChanged
                        RaiseEvent ValueChanged()
                        Exit For
                    End If
                Next
            End Set
        End Property

        Public Function GetItemAt(ByVal 索引 As UInteger) As 变量
            Dim variable As 变量
            ' Because the index is unsigned it cannot be negative, so only the upper bound is
            ' checked: with three items, index 3 returns Nothing.
            If 索引 < Me.InnerList.Count Then
                variable = CType(Me.InnerList.Item(CInt(索引)), 变量)
            Else
                variable = Nothing
            End If
            Return variable
        End Function

        Public Sub SetItemAt(ByVal 索引 As UInteger, ByVal 变量 As 变量)
            ' This indexer does no bounds check, so an index at or past Count makes InnerList
            ' throw.
            Me.InnerList.Item(CInt(索引)) = 变量
        End Sub

        Private Sub OnVariableChanged()
            ' Relays each item's Update as the collection's ValueChanged, which gives listeners a
            ' single event to subscribe to.
            RaiseEvent ValueChanged()
        End Sub

        Public ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of 变量).IsReadOnly
            Get
                Return Me.InnerList.IsReadOnly
            End Get
        End Property

        Private ReadOnly Property Count As Integer Implements ICollection(Of 变量).Count
            Get
                Return Me.InnerList.Count
            End Get
        End Property

        ''' <summary>
        ''' Every Add overload appends to the list, then subscribes to Update, then raises
        ''' ValueChanged.
        ''' </summary>
        Public Sub Add(ByVal item As 变量) Implements ICollection(Of 变量).Add
            Me.InnerList.Add(item)
            AddHandler item.Update, AddressOf Me.OnVariableChanged
            RaiseEvent ValueChanged()
        End Sub

        Friend Sub Add(ByVal 名称 As String, ByVal 值 As String)
            Dim variable As 变量 = New 变量(名称, 值)
            Me.InnerList.Add(variable)
            AddHandler variable.Update, AddressOf Me.OnVariableChanged
            RaiseEvent ValueChanged()
        End Sub

        Friend Sub Add(ByVal 名称 As String)
            Dim variable As 变量 = New 变量(名称)
            Me.InnerList.Add(variable)
            AddHandler variable.Update, AddressOf Me.OnVariableChanged
            RaiseEvent ValueChanged()
        End Sub

        Friend Sub Add(ByVal 名称 As String, ByVal 颜色 As System.Drawing.Color)
            Dim variable As 变量 = New 变量(名称, 颜色)
            Me.InnerList.Add(variable)
            AddHandler variable.Update, AddressOf Me.OnVariableChanged
            RaiseEvent ValueChanged()
        End Sub

        Friend Sub CopyTo(ByVal array As 变量(), ByVal arrayIndex As Integer) Implements ICollection(Of 变量).CopyTo
            Me.InnerList.CopyTo(array, arrayIndex)
        End Sub

        Private Sub Clear() Implements ICollection(Of 变量).Clear
            Me.InnerList.Clear()
            ' ValueChanged is raised after the list is emptied, so handlers see a count of zero.
            RaiseEvent ValueChanged()
        End Sub

        Public Function Contains(ByVal item As 变量) As Boolean Implements ICollection(Of 变量).Contains
            Return Me.InnerList.Contains(item)
        End Function

    End Class

End Class
End Namespace

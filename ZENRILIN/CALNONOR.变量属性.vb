' Defines a variable item whose property setters each store the value and then raise an Update
' event, plus a typed list of these items built on CollectionBase. The list raises ValueChanged
' after it inserts or removes items. When an item is removed through Remove or RemoveByName, the
' list first detaches its OnVariableChanged handler from that item's Update event. ToString
' returns the item's name, so the name is what shows wherever an item is displayed as text.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Namespace ZENRILIN
    Partial Class CALNONOR
        Inherits UserControl


#Region "变量"


        Partial Public NotInheritable Class 变量
            Friend UserData As Object

            ''' <summary>
            ''' Update carries no arguments, so listeners must re-read whichever properties they
            ''' need after it fires.
            ''' </summary>
            Friend Event Update As UpdateEventHandler
            Public Overrides Function ToString() As String
                Return 名称
            End Function
#Region "属性"
            Public Property 名称 As String
                Get
                    Return CStr(NameValue)
                End Get
                Set(ByVal v As String)
                    NameValue = v
                    ' No comparison with the old value is made, so Update fires even when the same
                    ' name is assigned again.
                    RaiseEvent Update()
                End Set
            End Property

            Public Property Visible As Boolean
                Get
                    Return _visible
                End Get
                Set(ByVal value As Boolean)
                    _visible = value
                    RaiseEvent Update()
                End Set
            End Property

            Public Property Selected As Boolean
                Get
                    Return _selected
                End Get
                Set(ByVal value As Boolean)
                    _selected = value
                    RaiseEvent Update()
                End Set
            End Property

            Public Property Checked As Boolean
                Get
                    Return _checkedState
                End Get
                Set(ByVal value As Boolean)
                    _checkedState = value
                    RaiseEvent Update()
                End Set
            End Property

            Public ReadOnly Property StateText As String
                Get
                    ' Gives "True" or "False" taken from the visibility flag only, not from
                    ' Selected or Checked.
                    Return CStr(_visible)
                End Get
            End Property

            ''' <summary>
            ''' Caption has no getter; the value is stored and announced through Update but cannot
            ''' be read back from outside.
            ''' </summary>
            Public WriteOnly Property Caption As String
                Set(ByVal value As String)
                    _caption = value
                    RaiseEvent Update()
                End Set
            End Property

            Public Property Color As Color
                Get
                    Return _color
                End Get
                Set(value As Color)
                    _color = value
                    RaiseEvent Update()
                End Set
            End Property


#End Region
            ''' <summary>
            ''' Clears colour, flags and caption in one pass and raises Update once, instead of once
            ''' per field as setting each property would; the name and UserData are left unchanged.
            ''' </summary>
            Public Sub ResetState()
                _color = Color.Empty
                _selected = False
                _visible = False
                _checkedState = False
                _caption = ""
                RaiseEvent Update()
            End Sub
        End Class
#End Region
        Partial Public NotInheritable Class 变量集合
            Inherits CollectionBase
            Implements IList(Of 变量)

#Region "继承接口"
            Default Public Shadows Property Item(b As Integer) As 变量 Implements IList(Of 变量).Item
                Get
                    ' Items come back from the untyped inner list through a cast to 变量.
                    Return CType(List.Item(b), 变量)
                End Get
                Set(e As 变量)
                    ' Replacing an item this way raises no ValueChanged and attaches or detaches
                    ' no Update handler.
                    List.Item(b) = e
                End Set
            End Property
            ''' <summary>
            ''' Yields items in list order, so For Each over the collection receives typed 变量
            ''' values.
            ''' </summary>
            Private Iterator Function GetEnumerator() As IEnumerator(Of 变量) Implements IEnumerable(Of 变量).GetEnumerator
                Dim t As Object
                For Each t In List
                    Yield CType(t, 变量)
                Next
            End Function
            Public Shadows Function IndexOf(b As 变量) As Integer Implements IList(Of 变量).IndexOf
                Return List.IndexOf(b)
            End Function


            ''' <summary>
            ''' Later items shift up one position before ValueChanged is raised.
            ''' </summary>
            Public Shadows Sub Insert(b As Integer, e As 变量) Implements IList(Of 变量).Insert
                List.Insert(b, e)
                RaiseEvent ValueChanged()
            End Sub

            ''' <summary>
            ''' Unlike Remove and RemoveByName, this path leaves the item's Update handler in place.
            ''' </summary>
            Private Shadows Sub RemoveAt(b As Integer) Implements IList(Of 变量).RemoveAt
                List.RemoveAt(b)
                RaiseEvent ValueChanged()
            End Sub

#End Region

#Region "添加删除触发事件"
            Public Function Remove(b As 变量) As Boolean Implements ICollection(Of 变量).Remove
                ' Detaching first means the removed item's later Update events no longer reach
                ' this collection.
                RemoveHandler b.Update, AddressOf OnVariableChanged
                List.Remove(b)
                RaiseEvent ValueChanged()
                Return True
            End Function

            Public Sub RemoveByName(b As String)
                For Each k As 变量 In List
                    ' Both sides are trimmed, so passing "Speed " matches an item named " Speed".
                    If Trim(k.名称) = Trim(b) Then
                        RemoveHandler k.Update, AddressOf OnVariableChanged
                        List.Remove(k)
                        ' Leaving the loop right after removal is required, because changing List
                        ' during For Each would break the enumerator on its next step; only the
                        ' first match is removed.
                        Exit For
                    End If
                Next
                ' ValueChanged is raised even when no item matched.
                RaiseEvent ValueChanged()
            End Sub
#End Region
        End Class
    End Class
End Namespace

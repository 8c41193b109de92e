' Keeps a list of member bindings without duplicates, where each binding pairs an object with one
' of its fields or properties and holds the last value read from it. Each Value reads its member
' again through reflection in SyncFromMember and reports whether the cached value changed. The
' collection stores every added item twice, once in the CollectionBase List and once in _items,
' and RaiseAllChanged rebuilds List from _items. Each add method skips an item when 包含 finds a
' match for it in List, and otherwise raises ValueChanged.
Imports System.ComponentModel

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

#Region "2.0"
    Partial Public NotInheritable Class 变量绑定类
        Inherits CollectionBase
        Implements IList(Of Value)

        ''' <summary>
        ''' Raised by the add methods, the indexer setter and RemoveObject; Insert, Remove,
        ''' RemoveAt, Clear and RaiseAllChanged raise nothing.
        ''' </summary>
        Public Event ValueChanged As ValueChangedEventHandler

        Public NotInheritable Class Value
            Public Target As Object, Member As Object, _currentValue As Object
            ''' <summary>
            ''' True means SyncFromMember reads Member as a FieldInfo, and False means it reads it
            ''' as a PropertyInfo.
            ''' </summary>
            Public _isActive As Boolean = True
            Private _name As Object = ""
            ''' <summary>
            ''' These three hold the constructor's 是数值, 是文本 and 是日期 flags, in that order.
            ''' </summary>
            Friend _isDirty As Boolean = False
            Friend _isReadOnly As Boolean = False
            Friend _hasError As Boolean = False
            Friend _label As Object = ""

            ''' <summary>
            ''' A bound field (是字段) or property of 实例; the three flags say how BuildDisplayText
            ''' writes its value: rounded number, trimmed text, date in the member's 日期格式.
            ''' </summary>
            Public Sub New(实例 As Object, 成员 As Reflection.MemberInfo, 当前值 As Object, 是字段 As Boolean, 是数值 As Boolean, 是文本 As Boolean, 是日期 As Boolean)
                ' 是字段 must agree with the runtime type of 成员, or the cast in SyncFromMember throws
                ' and is swallowed, so that binding never reports a change. 成员 cannot be Nothing,
                ' because its Name is read below.
                Target = 实例 : Member = 成员 : _currentValue = 当前值 : _isActive = 是字段
                _isDirty = 是数值 : _isReadOnly = 是文本 : _hasError = 是日期
                _name = 成员.Name
            End Sub

            Public ReadOnly Property Name As String
                Get
                    Return DirectCast(_name, String)
                End Get
            End Property

            ''' <summary>
            ''' Reads the member's current value, stores it and returns True only when it differs by
            ''' Object.Equals. Boxed numbers compare by value, so a cache of 5 and a read of 5
            ''' return False, while a read of 7 returns True and caches 7.
            ''' </summary>
            Public Function SyncFromMember() As Boolean
                Try
                    Dim 缓存 As Object = Nothing
                    Dim 字段方式 As Boolean = _isActive
                    If 字段方式 = True Then
                        缓存 = CType(Member, Reflection.FieldInfo).GetValue(Target)
                    Else
                        缓存 = CType(Member, Reflection.PropertyInfo).GetValue(Target, Nothing)
                    End If
                    Dim 已更新 As Boolean = Not Object.Equals(缓存, _currentValue)
                    If 已更新 Then _currentValue = 缓存
                    Return 已更新
                Catch ex As Exception
                    Return False
                End Try
            End Function
        End Class

        Partial Friend NotInheritable Class ValueHolder
            Public _bindingValue As Value

            ''' <summary>
            ''' Value does not override Equals, so this is reference equality: the same Value
            ''' instance is found again, but a second Value bound to the same member is not.
            ''' </summary>
            Friend Function MatchesBinding(ByVal x As Object) As Boolean
                ' Each list element is compared with the held binding.
                Return Object.Equals(x, _bindingValue)
            End Function
        End Class

#Region "IList(Of Value)"
        ''' <summary>
        ''' Adding the same Value twice exits on the second call with no event. The item goes into
        ''' _items as well as List so that RaiseAllChanged can restore it.
        ''' </summary>
        Protected Overloads Sub Add(ByVal item As Value)
            Dim holder As New ValueHolder
            holder._bindingValue = item
            If 神扩展.神扩展.包含(Of Object)(List, AddressOf holder.MatchesBinding) Then Exit Sub
            _items.Add(holder._bindingValue)
            List.Add(holder._bindingValue)
            RaiseEvent ValueChanged()
        End Sub
        Private Sub Add1(ByVal item As Value) Implements ICollection(Of Value).Add
            Me.Add(item)
        End Sub
        ''' <summary>
        ''' This and the next two methods follow the same add pattern for untyped items, each using
        ''' its own holder's matcher. The enumerator and indexer cast elements to Value, so a
        ''' non-Value item added here makes them throw InvalidCastException.
        ''' </summary>
        Public Sub AppendObject(ByVal b As Object)
            Dim holder As New InsertHolder
            holder.Target = b
            If 神扩展.神扩展.包含(Of Object)(List, AddressOf holder.Matches) Then Exit Sub
            _items.Add(holder.Target)
            List.Add(holder.Target)
            RaiseEvent ValueChanged()
        End Sub
        Public Overloads Sub Add(ByVal Item As Object)
            Dim holder As New AddObjectHolder
            holder.Item = Item
            If 神扩展.神扩展.包含(Of Object)(List, AddressOf holder.Matches) Then Exit Sub
            _items.Add(holder.Item)
            List.Add(holder.Item)
            RaiseEvent ValueChanged()
        End Sub
        Public Sub AddRawObject(ByVal b As Object)
            Dim holder As New OperandMatcher
            holder.Operand = b
            If 神扩展.神扩展.包含(Of Object)(List, AddressOf holder.Matches) Then Exit Sub
            _items.Add(holder.Operand)
            List.Add(holder.Operand)
            RaiseEvent ValueChanged()
        End Sub
        Public Function Contains(ByVal b As Value) As Boolean Implements ICollection(Of Value).Contains
            Dim holder As New ContainsHolder
            holder.Item = b
            Return 神扩展.神扩展.包含(Of Object)(List, AddressOf holder.Matches)
        End Function
        ''' <summary>
        ''' Walks backward so that RemoveAt does not shift the elements still to be visited. Removal
        ''' touches only List, so a later RaiseAllChanged puts removed items back from _items, and
        ''' the event is raised even when nothing matched.
        ''' </summary>
        Public Sub RemoveObject(ByVal b As Object)
            For i As Integer = List.Count - 1 To 0 Step -1
                If Object.Equals(CallByName(List(i), "", CallType.Get), b) Then List.RemoveAt(i)
            Next
            RaiseEvent ValueChanged()
        End Sub
        Public Sub CopyTo(ByVal array() As Value, ByVal arrayIndex As Integer) Implements ICollection(Of Value).CopyTo
            List.CopyTo(array, arrayIndex)
        End Sub
        Public Function IndexOf(ByVal item As Value) As Integer Implements IList(Of Value).IndexOf
            Return Me.List.IndexOf(item)
        End Function

        ''' <summary>
        ''' Like Remove, RemoveAt and Clear, this changes only List and not _items, so
        ''' RaiseAllChanged drops the inserted item; no event is raised.
        ''' </summary>
        Public Sub Insert(ByVal index As Integer, ByVal item As Value) Implements IList(Of Value).Insert
            Me.List.Insert(index, item)
        End Sub

        Private Sub RemoveAt(ByVal index1 As Integer) Implements IList(Of Value).RemoveAt
            Me.List.RemoveAt(index1)
        End Sub

        Default Public Property IList_Item(ByVal index3 As Integer) As Value Implements IList(Of Value).Item
            Get
                Return DirectCast(List(index3), Value)
            End Get
            Set(ByVal value As Value)
                List(index3) = value
                RaiseEvent ValueChanged()
            End Set
        End Property

        ''' <summary>
        ''' Returns True whether or not item was in the list.
        ''' </summary>
        Public Function [Remove](ByVal item As Value) As Boolean Implements ICollection(Of Value).Remove
            Me.List.Remove(item)
            Return True
        End Function

        ''' <summary>
        ''' 删除所有项
        ''' </summary>
        Private Sub Clear() Implements ICollection(Of Value).Clear
            Me.List.Clear()
        End Sub

        ''' <summary>
        ''' Each element is cast to Value as it is yielded.
        ''' </summary>
        Private Iterator Function GetEnumerator1() As IEnumerator(Of Value) Implements IEnumerable(Of Value).GetEnumerator
            For Each 项 As Value In Me.List
                Yield 项
            Next
        End Function

        Private ReadOnly Property Count1() As Integer Implements ICollection(Of Value).Count
            Get
                Return List.Count
            End Get
        End Property

        Private ReadOnly Property IsReadOnly() As Boolean Implements ICollection(Of Value).IsReadOnly
            Get
                Return Me.List.IsReadOnly
            End Get
        End Property
#End Region
        ''' <summary>
        ''' Discards List's current contents and adds back every item in _items in that collection's
        ''' order; it raises no ValueChanged itself.
        ''' </summary>
        Friend Sub RaiseAllChanged()
            List.Clear()
            Dim m As Object
            For Each m In _items
                List.Add(m)
            Next
        End Sub
    End Class
#End Region
End Class
End Namespace

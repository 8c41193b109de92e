Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
  Partial Public Module 神扩展
    ''' <summary>
    ''' Holds a control name, a value and a property name as public fields, with no constructor or
    ''' checks.
    ''' </summary>
    Public Class 控件值
      Public 控件名称 As String
      Public 值 As Object
      Public 属性名 As String
    End Class
#Region "List"

    <Extension()>
    Public Function 下移(ByVal LvItem As ListViewItem) As ListViewItem
      Try
        Dim curr As ListViewItem                 '用于保存临时的ListViewItem 
        Dim k As Integer                         '用于临时储存数值 
        Dim 父控件 As ListView
        If LvItem Is Nothing Then Return Nothing
        '1 判断ListView的SelectedItems.Count是否小于1. 
        If LvItem.ListView.SelectedItems.Count < 1 Then
          Return LvItem
        End If
        '2 判断Index是否小于ListView的Items.Count-1 
        If LvItem.Index >= LvItem.ListView.Items.Count - 1 Then
          Return LvItem
        End If
        父控件 = LvItem.ListView
        '3 复制该项 
        curr = New ListViewItem
        curr.ImageIndex = LvItem.ImageIndex
        curr.Tag = LvItem.Tag
        curr.Text = LvItem.Text
        curr.Name = LvItem.Name
        ' The copy keeps the original's group, so moving a row does not change which group it is
        ' shown under.
        curr.Group = LvItem.Group
        ' A new item already has sub-item 0, which holds its own text, so copying starts at index
        ' 1.
        For n1 As Integer = 1 To LvItem.SubItems.Count - 1
          curr.SubItems.Add(LvItem.SubItems(n1))
        Next
        ' This loop covers every index, including sub-item 0, whose Text is the item's own text.
        For n1 As Integer = 0 To LvItem.SubItems.Count - 1
          curr.SubItems(n1).Tag = LvItem.SubItems(n1).Tag
          curr.SubItems(n1).Text = LvItem.SubItems(n1).Text
          curr.SubItems(n1).Name = LvItem.SubItems(n1).Name
        Next
        ' Taken before Remove, after which this item no longer has a position. Removal shifts
        ' later rows up, so for row 2 of 5, k = 3 lands it after the former row 3.
        k = LvItem.Index + 1
        '4 删除栏位该项 
        父控件.Items.Remove(LvItem)
        '5 将该项插入Index+1的行。 
        父控件.Items.Insert(k, curr)
        '6 设置该Item行. 
        curr.Selected = True
        Return curr
      Catch ex As Exception
        ' Any exception returns the original item. This includes the NullReferenceException thrown
        ' when LvItem belongs to no ListView.
        Return LvItem
      End Try
    End Function

    <Extension()>
    Public Function 上移(ByVal LvItem As ListViewItem) As ListViewItem
      Try
        Dim 父控件 As ListView
        Dim curr As ListViewItem                 '用于保存临时的ListViewItem 
        Dim k As Integer                         '用于临时储存数值 
        If LvItem Is Nothing Then Return Nothing
        '1 判断ListView的SelectedItems.Count是否小于1. 
        If LvItem.ListView.SelectedItems.Count < 1 Then
          Return LvItem
        End If
        '首先判断Index是否大于0 
        If LvItem.Index > 0 Then
          父控件 = LvItem.ListView
          '2 复制该项 
          curr = New ListViewItem
          curr.ImageIndex = LvItem.ImageIndex
          curr.Tag = LvItem.Tag
          curr.Text = LvItem.Text
          curr.Name = LvItem.Name
          curr.Group = LvItem.Group
          For n1 As Integer = 1 To LvItem.SubItems.Count - 1
            curr.SubItems.Add(LvItem.SubItems(n1))
          Next
          For n1 As Integer = 0 To LvItem.SubItems.Count - 1
            curr.SubItems(n1).Tag = LvItem.SubItems(n1).Tag
            curr.SubItems(n1).Text = LvItem.SubItems(n1).Text
            curr.SubItems(n1).Name = LvItem.SubItems(n1).Name
          Next
          '3 删除该项,并将删除的那行插入到Index-1行中 
          k = LvItem.Index - 1
          父控件.Items.Remove(LvItem)
          父控件.Items.Insert(k, curr)
          '最后设置现行项. 
          curr.Selected = True
          Return curr
        Else
          Return LvItem
        End If
      Catch ex As Exception
        Return LvItem
      End Try
    End Function
    ''' <summary>
    ''' Each 添加 overload builds a register from its arguments and hands it to the two-argument 添加
    ''' with False. It then returns whatever that call returns.
    ''' </summary>
    <Extension()>
    Public Function 添加(ByVal Lst As List(Of 通讯.ModBus从机.Modbus寄存器), ByVal 地址 As UInteger) As 通讯.ModBus从机.Modbus寄存器
      Return Lst.添加(New 通讯.ModBus从机.Modbus寄存器(地址), False)
    End Function
    <Extension()>
    Public Function 添加(ByVal Lst As List(Of 通讯.ModBus从机.Modbus寄存器), ByVal 地址 As UInteger, ByVal 名称 As String) As 通讯.ModBus从机.Modbus寄存器
      Return Lst.添加(New 通讯.ModBus从机.Modbus寄存器(地址, 名称), False)
    End Function
    <Extension()>
    Public Function 添加(ByVal Lst As List(Of 通讯.ModBus从机.Modbus寄存器), ByVal 地址 As UInteger, ByVal 采集源 As Func(Of Byte())) As 通讯.ModBus从机.Modbus寄存器
      Return Lst.添加(New 通讯.ModBus从机.Modbus寄存器(地址, 采集源), False)
    End Function
    <Extension()>
    Public Function 添加(ByVal Lst As List(Of 通讯.ModBus从机.Modbus寄存器), ByVal 地址 As UInteger, ByVal 名称 As String, ByVal 采集源 As Func(Of Byte())) As 通讯.ModBus从机.Modbus寄存器
      Return Lst.添加(New 通讯.ModBus从机.Modbus寄存器(地址, 名称, 采集源), False)
    End Function
#End Region

    ''' <summary>
    ''' A mutable pair with public fields. The parameterless constructor leaves both fields at their
    ''' type defaults.
    ''' </summary>
    Public Class KeyValue(Of T1, T2)
      Public Key As T1
      Public Value As T2
      Public Sub New()
      End Sub
      Public Sub New(ByVal Key As T1, ByVal Value As T2)
        Me.Key = Key
        Me.Value = Value
      End Sub
      Public Overrides Function ToString() As String
        ' Throws when Key or Value is Nothing.
        Return $"{ChrW(31569)}{Me.Key.ToString} {Me.Value.ToString}{ChrW(31569)}"
      End Function
      ''' <summary>
      ''' Throws when A is Nothing.
      ''' </summary>
      Public Shared Widening Operator CType(A As KeyValue(Of T1, T2)) As T2
        Return A.Value
      End Operator
      ''' <summary>
      ''' Only the first two elements are used; a wrong element type makes the cast throw.
      ''' </summary>
      Public Shared Widening Operator CType(Obj As Object()) As KeyValue(Of T1, T2)
        ' Nothing or fewer than two elements gives Nothing instead of throwing. For example {1}
        ' gives Nothing, and {1, "a", x} uses only 1 and "a".
        If Obj Is Nothing OrElse Obj.Length < 2 Then Return Nothing
        Return New KeyValue(Of T1, T2)(CType(Obj(0), T1), CType(Obj(1), T2))
      End Operator
    End Class
  End Module

End Namespace

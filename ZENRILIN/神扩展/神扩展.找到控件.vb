' Extension helpers that walk collections with a callback and search a WinForms control tree
' depth-first. The 遍历 overloads fetch items by position with ElementAtOrDefault and pass the index
' along; some let the callback stop the loop by returning True. The 遍历_高速无序 overloads use a plain
' For Each instead. The 找到控件 overloads recurse through Controls collections and return the first
' match by trimmed, case-insensitive name, by type T, or by a predicate; one overload gathers
' every control of type T. Exceptions during a search are printed to Debug and reported as
' Nothing, the same result as no match.
Imports System.Drawing.Bitmap
Imports System.Runtime.InteropServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

  ''' <summary>
  ''' 遍历ICollection对象(无排序规则，更高速)  将顺序执行 处理过程
  ''' </summary>
  <Runtime.CompilerServices.Extension> Public Sub 遍历_高速无序(Of T)(遍历对象 As ICollection, 处理过程 As Action(Of T))
    ' An empty or Nothing collection returns without calling the callback. Each element is
    ' converted with CType, so an element that cannot convert to T throws out of this method.
    If 遍历对象 Is Nothing OrElse 遍历对象.Count = 0 Then Exit Sub
    For Each obj In 遍历对象
      处理过程(CType(obj, T))
    Next
  End Sub

  ''' <summary>
  ''' 遍历ICollection(Of) Generic.List集合 对象(无排序规则，更高速) 将顺序执行 处理过程
  ''' </summary>
  <Runtime.CompilerServices.Extension> Public Sub 遍历_高速无序(Of T)(遍历对象 As ICollection(Of T), 处理过程 As Action(Of T))
    If 遍历对象 Is Nothing OrElse 遍历对象.Count = 0 Then Exit Sub
    For Each obj In 遍历对象
      ' TypeOf Nothing Is T is False, so Nothing elements are skipped rather than passed to the
      ' callback.
      If TypeOf obj Is T Then
        处理过程(obj)
      End If
    Next
  End Sub

  ''' <summary>
  ''' 遍历集合 数组 将顺序执行 处理过程 可设置一个条件可以跳出
  ''' </summary>
  <Runtime.CompilerServices.Extension> Public Sub 遍历(Of T)(遍历对象 As IEnumerable(Of T), 处理过程 As Func(Of T, Integer, Boolean))
    ' Count here is the LINQ extension, so a sequence that is not a collection is enumerated once
    ' to count it and again for each ElementAtOrDefault lookup.
    If 遍历对象.Count = 0 Then Exit Sub
    With 遍历对象
      ' The upper bound is evaluated once before the loop. If the sequence shrinks during the
      ' callbacks, the remaining indexes yield the default value of T.
      For i As Integer = 0 To 遍历对象.Count - 1
        ' Returning True ends the walk early. For example, with {"a","b","c"}, a callback that
        ' returns True at index 1 never sees "c".
        If 处理过程(.ElementAtOrDefault(i), i) Then Exit For
      Next
    End With
  End Sub

  ''' <summary>
  ''' 遍历集合 数组 将顺序执行 处理过程 可设置一个条件可以跳出
  ''' </summary>
  <Runtime.CompilerServices.Extension> Public Sub 遍历(Of T)(遍历对象 As IEnumerable(Of T), 处理过程 As Func(Of T, Boolean))
    If 遍历对象.Count = 0 Then Exit Sub
    With 遍历对象
      For i As Integer = 0 To 遍历对象.Count - 1
        If 处理过程(.ElementAtOrDefault(i)) Then Exit For
      Next
    End With
  End Sub

  ''' <summary>
  ''' 遍历集合 数组 将顺序执行 处理过程
  ''' </summary>
  <Runtime.CompilerServices.Extension> Public Sub 遍历(Of T)(遍历对象 As IEnumerable(Of T), 处理过程 As Action(Of T, Integer))
    If 遍历对象.Count = 0 Then Exit Sub
    With 遍历对象
      ' The callback receives each item with its zero-based position, for example ("a",0),
      ' ("b",1), ("c",2).
      For i As Integer = 0 To 遍历对象.Count - 1
        处理过程(.ElementAtOrDefault(i), i)
      Next
    End With
  End Sub

  ''' <summary>
  ''' 遍历集合 数组 将顺序执行 处理过程
  ''' </summary>
  <Runtime.CompilerServices.Extension> Public Sub 遍历(Of T)(遍历对象 As IEnumerable(Of T), 处理过程 As Action(Of T))
    If 遍历对象.Count = 0 Then Exit Sub
    With 遍历对象
      For i As Integer = 0 To 遍历对象.Count - 1
        处理过程(.ElementAtOrDefault(i))
      Next
    End With
  End Sub

  ''' <summary>
  ''' 遍历IEnumerable对象(无排序规则，更高速)  将顺序执行 处理过程
  ''' </summary>
  <Runtime.CompilerServices.Extension> Public Sub 遍历_高速无序(Of T)(遍历对象 As IEnumerable, 处理过程 As Action(Of T))
    ' For Each over a non-generic IEnumerable yields Object, so each item is cast to T on the way
    ' in.
    For Each obj In 遍历对象
      处理过程(CType(obj, T))
    Next
  End Sub

  ''' <summary>
  ''' 遍历IEnumerable(Of )对象(无排序规则，更高速)  将顺序执行 处理过程
  ''' </summary>
  <Runtime.CompilerServices.Extension> Public Sub 遍历_高速无序(Of T)(遍历对象 As IEnumerable(Of T), 处理过程 As Action(Of T))
    ' Because the element type is already T, the TypeOf test below only filters out Nothing
    ' elements.
    If 遍历对象.Count = 0 Then Exit Sub
    For Each obj In 遍历对象
      If TypeOf obj Is T Then
        处理过程(obj)
      End If
    Next
  End Sub


  ''' <summary>
  ''' 找到控件
  ''' </summary>
  ''' <param name="C">C为回传的控件</param>
  ''' <param name="控件名称">控件名称</param>
  <Runtime.CompilerServices.Extension> Public Function 找到控件(C As Control, 控件名称 As String) As Control
    Dim T会203 As Control
    Dim T会205 As Control
    ' A control with no children returns Nothing immediately, which also ends each branch of the
    ' recursion.
    If C.Controls.Count = 0 Then Return Nothing
    Try
      Dim MaxID As Integer = C.Controls.Count - 1
      For ID As Integer = 0 To MaxID
        T会203 = C.Controls.Item(ID) '将子控件放到变量
        ' Both names are trimmed and lowercased, so a control named " Button1 " matches "button1".
        If LCase(Trim(T会203.Name)) = LCase(Trim(控件名称)) Then '这是在比较控件名
          Return T会203
        End If
        ' Each child is tested before its own subtree, and that whole subtree is searched before
        ' the next sibling. The first hit in this pre-order walk wins.
        If T会203.HasChildren Then '如果有子控件，那么进入该子控件查找
          T会205 = 找到控件(T会203, 控件名称)
          If T会205 IsNot Nothing Then Return T会205
        End If
      Next
      Return Nothing
    Catch ex As Exception
      ' Any exception is swallowed here, so callers cannot tell a failed search from a control
      ' that was not found.
      Debug.Print(ex.Message)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' 找到控件
  ''' </summary>
  ''' <typeparam name="T">控件类型</typeparam>
  ''' <param name="C">控件</param>
  ''' <param name="控件名称">控件名</param>
  <Runtime.CompilerServices.Extension> Public Function 找到控件(Of T)(C As Control, 控件名称 As String) As T
    If C.Controls.Count = 0 Then Return Nothing
    Try
      Dim List As Control

      For Each List In C.Controls
        ' The name is compared only for controls of type T. A non-T control with a matching name
        ' is passed over, but its children are still searched.
        If TypeOf List Is T Then
          If LCase(Trim(List.Name)) = LCase(Trim(控件名称)) Then Return CType(CObj(List), T)
        End If

        If List.HasChildren Then
          ' The result is held as Object so that the Nothing test works for any T before the final
          ' conversion.
          Dim node As Object = 找到控件(Of T)(List, 控件名称)
          If node IsNot Nothing Then Return CType(node, T)

        End If
      Next
      Return Nothing
    Catch ex As Exception
      Debug.Print(ex.Message)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' 找到控件
  ''' </summary>
  ''' <typeparam name="T">控件类型</typeparam>
  ''' <param name="C">控件</param>
  ''' <param name="包括子控件">是否包括子控件</param>
  <Runtime.CompilerServices.Extension> Public Function 找到控件(Of T)(C As Control, Optional 包括子控件 As Boolean = True) As T()
    If C.Controls.Count = 0 Then Return Nothing
    Try
      Dim list As New List(Of T)
      Dim list_Control As Control
      For Each list_Control In C.Controls
        ' A parent is added before its descendants, which puts the array in pre-order.
        If TypeOf list_Control Is T Then list.Add(CType(CObj(list_Control), T))
        If 包括子控件 AndAlso list_Control.HasChildren Then
          ' The nested call always passes True, because this branch only runs when descendants are
          ' wanted.
          Dim node As T() = 找到控件(Of T)(list_Control, True)
          If node IsNot Nothing Then list.AddRange(node)
        End If
      Next
      If list.Count = 0 Then Return Nothing
      Return list.ToArray
    Catch ex As Exception
      Debug.Print(ex.Message)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' 找到控件
  ''' </summary>
  ''' <param name="C">控件</param>
  ''' <param name="查找条件">续找条件 匹配后返回</param>
  ''' <param name="查找时也从子级控件查找">是否查找子级控件</param>
  <Runtime.CompilerServices.Extension> Public Function 找到控件(Of T)(C As Control, 查找条件 As Func(Of Control, Boolean), Optional 查找时也从子级控件查找 As Boolean = True) As T
    If C.Controls.Count = 0 Then Return Nothing
    Try
      Dim List As Control

      For Each List In C.Controls
        ' AndAlso short-circuits, so the predicate only ever sees controls that are already of
        ' type T.
        If TypeOf List Is T AndAlso 查找条件(List) Then Return CType(CObj(List), T)
        If 查找时也从子级控件查找 AndAlso List.HasChildren Then
          Dim node As Object = 找到控件(Of T)(List, 查找条件, True)
          If node IsNot Nothing Then Return CType(node, T)
        End If
      Next
      Return Nothing
    Catch ex As Exception
      Debug.Print(ex.Message)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' 找到控件
  ''' </summary>
  ''' <param name="C">控件</param>
  ''' <param name="查找条件">续找条件 匹配后返回</param>
  ''' <param name="查找时也从子级控件查找">是否查找子级控件</param>
  <Runtime.CompilerServices.Extension> Public Function 找到控件(C As Control, 查找条件 As Func(Of Control, Boolean), Optional 查找时也从子级控件查找 As Boolean = True) As Control
    If C.Controls.Count = 0 Then Return Nothing
    Try
      Dim List As Control

      For Each List In C.Controls
        ' Unlike the typed overloads, the predicate is evaluated for every control at every depth.
        If 查找条件(List) Then Return List
        If 查找时也从子级控件查找 AndAlso List.HasChildren Then
          Dim node As Control = 找到控件(List, 查找条件, True)
          If node IsNot Nothing Then Return node
        End If
      Next
      Return Nothing
    Catch ex As Exception
      Debug.Print(ex.Message)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' 找到控件
  ''' </summary>
  ''' <param name="C">控件</param>
  ''' <param name="查找条件">续找条件 匹配后返回</param>
  ''' <param name="查找时也从子级控件查找">是否查找子级控件</param>
  <Runtime.CompilerServices.Extension> Public Function 找到控件(C As Control.ControlCollection, 查找条件 As Func(Of Control, Boolean), Optional 查找时也从子级控件查找 As Boolean = True) As Control
    If C.Count = 0 Then Return Nothing
    Try
      Dim List As Control

      For Each List In C
        If 查找条件(List) Then Return List
        If 查找时也从子级控件查找 AndAlso List.HasChildren Then
          ' The descent hands the child control to the Control-based overload, which searches that
          ' child's Controls.
          Dim node As Control = 找到控件(List, 查找条件, True)
          If node IsNot Nothing Then Return node
        End If
      Next
      Return Nothing
    Catch ex As Exception
      Debug.Print(ex.Message)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' 找到控件
  ''' </summary>
  ''' <typeparam name="T">控件类型</typeparam>
  ''' <param name="C">控件</param>
  ''' <param name="查找条件">续找条件 匹配后返回</param>
  ''' <param name="查找时也从子级控件查找">是否查找子级控件</param>
  <Runtime.CompilerServices.Extension> Public Function 找到控件(Of T)(C As Control.ControlCollection, 查找条件 As Func(Of Control, Boolean), Optional 查找时也从子级控件查找 As Boolean = True) As T
    If C.Count = 0 Then Return Nothing
    Try
      Dim List As Control

      For Each List In C
        If TypeOf List Is T Then
          If 查找条件(List) Then Return CType(CObj(List), T)
        End If
        If 查找时也从子级控件查找 AndAlso List.HasChildren Then
          ' The recursion stays on collection overloads by passing the child's Controls
          ' collection.
          Dim node As Object = 找到控件(Of T)(List.Controls, 查找条件, True)
          If node IsNot Nothing Then Return CType(node, T)
        End If
      Next
      Return Nothing
    Catch ex As Exception
      Debug.Print(ex.Message)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' 找到控件
  ''' </summary>
  ''' <typeparam name="T">控件类型</typeparam>
  ''' <param name="C">控件</param>
  ''' <param name="控件名称">控件名</param>
  <Runtime.CompilerServices.Extension> Public Function 找到控件(Of T)(C As Control.ControlCollection, 控件名称 As String) As T
    If C.Count = 0 Then Return Nothing
    Try
      Dim List As Control

      For Each List In C
        If TypeOf List Is T Then
          If LCase(Trim(List.Name)) = LCase(Trim(控件名称)) Then Return CType(CObj(List), T)
        End If

        ' This overload has no depth flag, so it always searches every level beneath the
        ' collection.
        If List.HasChildren Then
          Dim node As Object = 找到控件(Of T)(List.Controls, 控件名称)
          If node IsNot Nothing Then Return CType(node, T)
        End If
      Next
      Return Nothing
    Catch ex As Exception
      Debug.Print(ex.Message)
      Return Nothing
    End Try

  End Function

End Module
End Namespace

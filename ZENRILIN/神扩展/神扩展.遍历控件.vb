' Extension helpers for Windows Forms control trees and file paths. The control walks are
' depth-first, with a parent handled before its children, and call a callback on every control or
' only on those of a given type. The Func overloads stop once the callback returns True. Their
' nested levels mostly go through 遍历控件并判断条件, whose Boolean result lets each outer level stop after
' a deeper match. The file helpers check for files and read bytes, and treat paths starting with
' "\\" by listing the parent folder.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Net.Http
Imports ZENRILIN.神迹
Imports ZENRILIN.源代码


Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展

        <Extension>
        Public Function 找到控件(C As Control.ControlCollection, 控件名称 As String) As Control
            ' A missing collection gives Nothing, the same result as a name that is not found.
            If C Is Nothing Then Return Nothing
            Try
                For Each Item As Control In C
                    Dim Control As Control = Item
                    ' The search is depth-first in collection order, so it returns the first match
                    ' with a parent checked before its children. For Form > Panel1 > Button "ok",
                    ' the walk finishes Panel1's subtree before it looks at Panel2.
                    If Control.Name = 控件名称 Then Return Control
                    Dim 获取在控件 = Control.Controls.找到控件(控件名称)
                    If 获取在控件 IsNot Nothing Then Return 获取在控件
                Next
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        <Extension>
        Public Sub 遍历控件(遍历对象 As Control.ControlCollection, 执行过程 As Action(Of Control), Optional 包含所有子控件 As Boolean = False)
            ' An empty collection returns at once and the callback is never called.
            If 遍历对象.Count = 0 Then Return
            For Each Item As Control In 遍历对象
                Dim control As Control = Item
                执行过程(control)
                ' The walk descends only when asked to and only when the control has children. The
                ' parent's callback has already run by then.
                If 包含所有子控件 AndAlso control.HasChildren Then control.Controls.遍历控件(执行过程, 包含所有子控件)
            Next
        End Sub
        <Extension>
        Public Sub 遍历控件(Of 控件类型)(遍历对象 As Control.ControlCollection, 执行过程 As Action(Of 控件类型), Optional 包含所有子控件 As Boolean = False)
            If 遍历对象.Count = 0 Then Return
            Dim 控件 As Object = Nothing
            For Each Item As Control In 遍历对象
                Dim control As Control = Item
                ' Controls of other types are skipped for the callback but are still descended
                ' into below. The match goes through an Object variable, which depends on the
                ' runtime conversion to 控件类型 that this check has just confirmed.
                If TypeOf control Is 控件类型 Then
                    控件 = control
                    执行过程(控件)
                End If
                If 包含所有子控件 AndAlso control.HasChildren Then control.Controls.遍历控件(Of 控件类型)(执行过程, 包含所有子控件)
            Next
        End Sub
        <Extension>
        Public Sub 遍历控件(遍历对象 As Control.ControlCollection, 执行过程 As Func(Of Control, Boolean), Optional 包含所有子控件 As Boolean = False)
            If 遍历对象.Count = 0 Then Return
            For Each Item As Control In 遍历对象
                Dim control As Control = Item
                ' A True result ends the walk, including a True from a nested collection, so the
                ' parent level stops after a match deep in the tree.
                If 执行过程(control) Then Exit Sub
                If 包含所有子控件 AndAlso control.HasChildren AndAlso control.Controls.遍历控件并判断条件(Of Control)(执行过程, 包含所有子控件) Then Exit Sub
            Next
        End Sub
        <Extension>
        Public Sub 遍历控件(Of 控件类型)(遍历对象 As Control.ControlCollection, 执行过程 As Func(Of 控件类型, Boolean), Optional 包含所有子控件 As Boolean = False)
            If 遍历对象.Count = 0 Then Return
            Dim 控件 As Object = Nothing
            For Each Item As Control In 遍历对象
                Dim control As Control = Item
                If TypeOf control Is 控件类型 Then
                    控件 = control
                    If 执行过程(控件) Then Exit Sub
                End If
                ' This nested call uses the Sub overload, so a True found deeper ends only that
                ' nested level. The walk then goes on with the next sibling here.
                If 包含所有子控件 AndAlso control.HasChildren Then control.Controls.遍历控件(Of 控件类型)(执行过程, 包含所有子控件)
            Next
        End Sub
        <Extension>
        Public Function 遍历控件并判断条件(Of 控件类型)(遍历对象 As Control.ControlCollection, 执行过程 As Func(Of 控件类型, Boolean), Optional 包含所有子控件 As Boolean = False) As Boolean
            ' An empty collection counts as no match.
            If 遍历对象.Count = 0 Then Return False
            Dim 控件 As Object = Nothing
            For Each Item As Control In 遍历对象
                Dim control As Control = Item
                If TypeOf control Is 控件类型 Then
                    控件 = control
                    If 执行过程(控件) Then Return True
                End If
                ' A True from any depth comes back up through every level, so the whole walk stops
                ' at the first match.
                If 包含所有子控件 AndAlso control.HasChildren AndAlso control.Controls.遍历控件并判断条件(Of 控件类型)(执行过程, 包含所有子控件) Then Return True
            Next
            Return False
        End Function

        <Extension>
        Public Function 遍历控件并判断条件(遍历对象 As Control, 执行过程 As Func(Of Control, Boolean), Optional 包含所有子控件 As Boolean = False) As Boolean
            ' The Control overloads walk the control's own Controls collection. The control itself
            ' is never passed to the callback.
            For Each Item As Control In 遍历对象.Controls
                Dim control As Control = Item
                If 执行过程(control) Then Return True
                If 包含所有子控件 AndAlso control.HasChildren AndAlso control.Controls.遍历控件并判断条件(Of Control)(执行过程, 包含所有子控件) Then Return True
            Next
            Return False
        End Function

        <Extension>
        Public Function 遍历控件并判断条件(Of 控件类型)(遍历对象 As Control, 执行过程 As Func(Of 控件类型, Boolean), Optional 包含所有子控件 As Boolean = False) As Boolean
            Dim 控件 As Object = Nothing
            For Each Item As Control In 遍历对象.Controls
                Dim control As Control = Item
                If TypeOf control Is 控件类型 Then
                    控件 = control
                    If 执行过程(控件) Then Return True
                End If
                ' The Boolean result of the nested call decides whether this level stops as well.
                If 包含所有子控件 AndAlso control.HasChildren AndAlso control.Controls.遍历控件并判断条件(Of 控件类型)(执行过程, 包含所有子控件) Then Return True
            Next
            Return False
        End Function

        <Extension>
        Public Sub 遍历控件(Of 控件类型)(遍历对象 As Control, 执行过程 As Action(Of 控件类型), Optional 包含所有子控件 As Boolean = False)
            Dim 控件 As Object = Nothing
            For Each Item As Control In 遍历对象.Controls
                Dim control As Control = Item
                If TypeOf control Is 控件类型 Then
                    控件 = control
                    执行过程(控件)
                End If
                ' The top level is a control and each nested level is its Controls collection, so
                ' this call goes to the collection overload.
                If 包含所有子控件 AndAlso control.HasChildren Then control.Controls.遍历控件(Of 控件类型)(执行过程, 包含所有子控件)
            Next
        End Sub
        <Extension>
        Public Sub 遍历控件(遍历对象 As Control, 执行过程 As Action(Of Control), Optional 包含所有子控件 As Boolean = False)
            For Each Item As Control In 遍历对象.Controls
                Dim control As Control = Item
                执行过程(control)
                If 包含所有子控件 AndAlso control.HasChildren Then control.Controls.遍历控件(执行过程, 包含所有子控件)
            Next
        End Sub
        <Extension>
        Public Sub 遍历控件(Of 控件类型)(遍历对象 As Control, 执行过程 As Func(Of 控件类型, Boolean), Optional 包含所有子控件 As Boolean = False)
            Dim 控件 As Object = Nothing
            For Each Item As Control In 遍历对象.Controls
                Dim control As Control = Item
                If TypeOf control Is 控件类型 Then
                    控件 = control
                    If 执行过程(控件) Then Exit Sub
                End If
                ' The walk stops here as soon as a nested level reports a match.
                If 包含所有子控件 AndAlso control.HasChildren AndAlso control.Controls.遍历控件并判断条件(Of 控件类型)(执行过程, 包含所有子控件) Then Exit Sub
            Next
        End Sub
        <Extension>
        Public Sub 遍历控件(遍历对象 As Control, 执行过程 As Func(Of Control, Boolean), Optional 包含所有子控件 As Boolean = False)
            For Each Item As Control In 遍历对象.Controls
                Dim control As Control = Item
                If 执行过程(control) Then Exit Sub
                If 包含所有子控件 AndAlso control.HasChildren AndAlso control.Controls.遍历控件并判断条件(Of Control)(执行过程, 包含所有子控件) Then Exit Sub
            Next
        End Sub
        <Extension>
        Public Function 遍历并判断条件(Of T)(遍历对象 As ICollection, 执行过程 As Func(Of T, Boolean)) As Boolean
            ' Each element is converted to T as it is enumerated, and the loop stops at the first
            ' element the callback accepts.
            For Each Item As T In 遍历对象
                If 执行过程(Item) Then Return True
            Next
            Return False
        End Function
        <Extension>
        Public Function 存在文件(文件路径 As String) As Boolean
            ' A path starting with "\\" is looked up by listing the folder part, which is
            ' everything before the last backslash. For "\\host\dir\a.txt" that is "\\host\dir".
            If 文件路径.StartsWith("\\", True, Nothing) Then
                Return 包含(IO.Directory.GetFiles(文件路径.Substring(0, 文件路径.LastIndexOf("\"))), 文件路径)
            Else
                Return IO.File.Exists(文件路径)
            End If
        End Function
        <Extension>
        Public Sub 存在文件时执行(文件路径 As String, 执行 As Action(Of String))
            If 执行 Is Nothing Then Exit Sub
            ' A missing file does nothing, and there is no callback for that case.
            If IO.File.Exists(文件路径) Then 执行(文件路径)
        End Sub
        <Extension>
        Public Sub 存在文件时执行(文件路径 As String, 存在时执行 As Action(Of String), 不存在时执行 As Action(Of String))
            ' File existence is checked again in the ElseIf, and a callback that is Nothing is
            ' skipped, so neither callback may run.
            If IO.File.Exists(文件路径) AndAlso 存在时执行 IsNot Nothing Then
                存在时执行(文件路径)
            ElseIf IO.File.Exists(文件路径) = False AndAlso 不存在时执行 IsNot Nothing Then
                不存在时执行(文件路径)
            End If
        End Sub
        <Extension>
        Public Function 存在文件夹(文件夹路径 As String) As Boolean
            Return IO.Directory.Exists(文件夹路径)
        End Function
        <Extension>
        Public Function 读取文件(文件路径 As String) As Byte()
            If 文件路径.StartsWith("\\", True, Nothing) Then
                ' For "\\" paths the file is read from the folder listing only when a listed entry
                ' is exactly equal to the given path string.
                Dim 文件列表 = IO.Directory.GetFiles(文件路径.Substring(0, 文件路径.LastIndexOf("\")))
                Dim 计数 = 0
                While 计数 < 文件列表.Length
                    Dim Item = 文件列表(计数)
                    If Item = 文件路径 Then Return My.Computer.FileSystem.ReadAllBytes(Item)
                    计数 += 1
                End While
            End If
            ' This is reached by every other path and also by a "\\" path that had no exact match
            ' in the listing, so both routes end up reading the same path.
            Return My.Computer.FileSystem.ReadAllBytes(文件路径)
        End Function

    End Module
End Namespace

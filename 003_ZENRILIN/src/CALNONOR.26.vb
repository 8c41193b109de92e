Imports System.Reflection

Namespace ZENRILIN
    Partial Friend Class CALNONOR
        Inherits UserControl

        Partial Public NotInheritable Class 变量绑定类
            Inherits CollectionBase
            Implements IList(Of Value)

            Friend Function FindLastValue(条件 As Func(Of Value, Boolean)) As Value
                ' Walks from the highest index down, so the last matching binding wins; Nothing
                ' comes back when none matches or the list is empty.
                For i As Integer = InstanceHolder94.Run(AmberHolder.Run(Me, AmberHolder.Default), InstanceHolder94.Instance17) - 1 To 0 Step -1
                    If 条件(DirectCast(SelfInstanceHolder117.Run(AmberHolder.Run(Me, AmberHolder.Default), i, SelfInstanceHolder117.Instance02), Value)) Then
                        Return DirectCast(SelfInstanceHolder117.Run(AmberHolder.Run(Me, AmberHolder.Default), i, SelfInstanceHolder117.Instance02), Value)
                    End If
                Next
                Return Nothing
            End Function

            Friend Sub ResumeUpdates()
                _suspended = False
                ThreadSleeper.Run(50, ThreadSleeper.Sleep)
            End Sub

            Friend Sub SuspendUpdates()
                ' The early exit keeps a second polling loop from starting while one is running.
                If _suspended Then Exit Sub
                _suspended = False
                ThreadSleeper.Run(50, ThreadSleeper.Sleep)
                ' The flag must be True before PollValues starts, or its loop ends at once.
                _suspended = True
                ThreadPoolRunner.Run(New Action(AddressOf PollValues), ThreadPoolRunner.TaskRun)
            End Sub

            Private Sub PollValues()
                ' PollValues runs only while _suspended is True, so clearing the flag ends the
                ' loop at its next check.
                Do While _suspended
                    Try
                        If AlphaHolder.Run(Me, AlphaHolder.Tertiary) Then
                            If _stateHolder IsNot Nothing Then
                                If AlphaHolder.Run(_stateHolder, AlphaHolder.Legacy) Then
                                    ' The change event is passed through Control.Invoke on
                                    ' _stateHolder instead of being raised from this background
                                    ' loop.
                                    DirectCast(_stateHolder, Control).Invoke(New CrossAppDomainDelegate(AddressOf RaiseValueChanged))
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    DelayRunner.Run(50, False, DelayRunner.Delay)
                Loop
            End Sub

            Friend Sub 手动()
                Try
                    ' With no bindings, nothing is checked and ValueChanged is not raised.
                    If InstanceHolder94.Run(AmberHolder.Run(Me, AmberHolder.Default), InstanceHolder94.Instance17) <> 0 Then
                        For Each D变量 As Value In AmberHolder.Run(Me, AmberHolder.Default)
                            AlphaHolder.Run(D变量, AlphaHolder.Staged)
                        Next
                        ' Raised once after every binding has been checked, whatever each check
                        ' returned.
                        RaiseEvent ValueChanged()
                    End If
                Catch ex As Exception
                End Try
            End Sub

            Friend Sub Register(单个变量 As Value)
                ' Only a check that returns True makes the change event go out.
                If AlphaHolder.Run(单个变量, AlphaHolder.Staged) Then
                    DirectCast(_stateHolder, Control).Invoke(New CrossAppDomainDelegate(AddressOf RaiseValueChanged))
                End If
            End Sub

            Private Sub RaiseValueChanged()
                RaiseEvent ValueChanged()
            End Sub

            Friend Sub BindProperties(实例 As Object)
                Try
                    Dim 字段集合 As FieldInfo() = SessionContext.Run(SingletonHolder018.Run(实例, SingletonHolder018.Slot01), BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, SessionContext.Primary)
                    For Each 字段 As FieldInfo In 字段集合
                        Try
                            ' Only fields whose names are in _ignoredPropertyNames are bound; the list
                            ' selects them rather than leaving them out.
                            If _ignoredPropertyNames.Contains(NameReader.Run(NameReader.Run(字段, NameReader.MemberName), NameReader.TrimmedName)) Then
                                If Not TypeChecker.Run(SingletonHolder018.Run(字段, SingletonHolder018.Slot06), TypeChecker.Check01) Then
                                    ' Fields pass True as the fourth argument, and properties pass
                                    ' False.
                                    SelfInstanceHolder033.Run(AmberHolder.Run(Me, AmberHolder.Default), New Value(实例, 字段, FieldValueGetter.Run(字段, 实例, FieldValueGetter.Reader), True, TypeChecker.Run(SingletonHolder018.Run(字段, SingletonHolder018.Slot06), TypeChecker.Check02), TypeChecker.Run(SingletonHolder018.Run(字段, SingletonHolder018.Slot06), TypeChecker.Check03), NameReader.Run(SingletonHolder018.Run(字段, SingletonHolder018.Slot06), NameReader.TypeFullName) = SlotHolder107.Run(32406, SlotHolder107.Decoder)), SelfInstanceHolder033.Instance03)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim 属性集合 As PropertyInfo() = InstanceHolder78.Run(SingletonHolder018.Run(实例, SingletonHolder018.Slot01), BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, InstanceHolder78.Instance01)
                    For Each 属性 As PropertyInfo In 属性集合
                        Try
                            If _ignoredPropertyNames.Contains(NameReader.Run(NameReader.Run(属性, NameReader.MemberName), NameReader.TrimmedName)) Then
                                SelfInstanceHolder033.Run(AmberHolder.Run(Me, AmberHolder.Default), New Value(实例, 属性, SingletonHolder074.Run(属性, 实例, Nothing, SingletonHolder074.Slot01), False, TypeChecker.Run(SingletonHolder018.Run(属性, SingletonHolder018.Slot02), TypeChecker.Check02), TypeChecker.Run(SingletonHolder018.Run(属性, SingletonHolder018.Slot02), TypeChecker.Check03), NameReader.Run(SingletonHolder018.Run(属性, SingletonHolder018.Slot02), NameReader.TypeFullName) = SlotHolder107.Run(32406, SlotHolder107.Decoder)), SelfInstanceHolder033.Instance03)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try
            End Sub

            Friend Function HasValues() As Boolean
                Try
                    Dim 结果 As Boolean = False
                    ' Every binding is checked even after a True result, so each check still runs.
                    For Each D变量 As Value In AmberHolder.Run(Me, AmberHolder.Default)
                        If AlphaHolder.Run(D变量, AlphaHolder.Staged) Then
                            结果 = True
                        End If
                        ThreadSleeper.Run(30, ThreadSleeper.Sleep)
                    Next
                    Return 结果
                Catch ex As Exception
                    ' Any exception gives False, even if an earlier binding returned True.
                    Return False
                End Try
            End Function

            Public Sub Apply()
                FormValidator.Run(AmberHolder.Run(Me, AmberHolder.Default), FormValidator.Local)
                _items.Clear()
            End Sub
        End Class
    End Class
End Namespace

' Keeps a list of Value entries that mirror an object's fields and properties, and raises
' ValueChanged when entries report a sync from their member. BindProperties fills the list by
' reflection. SuspendUpdates starts a background loop that checks HasValues every 50 ms and passes
' ValueChanged to _stateHolder through Control.Invoke. The loop runs while _suspended is True, and
' ResumeUpdates ends it by clearing that flag. 手动 and Register run the same sync on demand, and
' Apply empties both the bound list and _items.
Imports System.Reflection

Namespace ZENRILIN
    Partial Friend Class CALNONOR
        Inherits UserControl

        Partial Public NotInheritable Class 变量绑定类
            Inherits CollectionBase
            Implements IList(Of Value)

            ''' <summary>
            ''' Walks from the last index down to zero, so the match nearest the end wins. For
            ''' example, with three items where indexes 0 and 2 satisfy 条件, index 2 is returned. An
            ''' empty list or no match returns Nothing.
            ''' </summary>
            Friend Function FindLastValue(条件 As Func(Of Value, Boolean)) As Value
                For i As Integer = ListCounter.Run(BindingListReader.Run(Me, BindingListReader.GetList), ListCounter.Count) - 1 To 0 Step -1
                    If 条件(DirectCast(ListItemReader.Run(BindingListReader.Run(Me, BindingListReader.GetList), i, ListItemReader.GetItem), Value)) Then
                        Return DirectCast(ListItemReader.Run(BindingListReader.Run(Me, BindingListReader.GetList), i, ListItemReader.GetItem), Value)
                    End If
                Next
                Return Nothing
            End Function

            Friend Sub ResumeUpdates()
                ' Clearing the flag makes PollValues leave its Do While loop at its next check.
                ' The 50 ms sleep matches the loop's own delay, giving it time to see the change.
                _suspended = False
                ThreadSleeper.Run(50, ThreadSleeper.Sleep)
            End Sub

            Friend Sub SuspendUpdates()
                ' A repeated call while already suspended returns early, so a second polling loop
                ' is not started on top of the first.
                If _suspended Then Exit Sub
                _suspended = False
                ThreadSleeper.Run(50, ThreadSleeper.Sleep)
                _suspended = True
                ' PollValues runs on the thread pool and keeps going until ResumeUpdates sets
                ' _suspended to False.
                ThreadPoolRunner.Run(New Action(AddressOf PollValues), ThreadPoolRunner.TaskRun)
            End Sub

            Private Sub PollValues()
                Do While _suspended
                    Try
                        ' HasValues syncs every entry, so each round both refreshes values and
                        ' reports whether any of them changed.
                        If BindingStateChecker.Run(Me, BindingStateChecker.HasValues) Then
                            If _stateHolder IsNot Nothing Then
                                ' Control.Invoke needs a created window handle, so the event is
                                ' skipped for any round in which _stateHolder has none yet.
                                If BindingStateChecker.Run(_stateHolder, BindingStateChecker.IsHandleCreated) Then
                                    ' The change event is passed through Control.Invoke on
                                    ' _stateHolder instead of being raised from this background
                                    ' loop.
                                    DirectCast(_stateHolder, Control).Invoke(New CrossAppDomainDelegate(AddressOf RaiseValueChanged))
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ' The pause keeps the loop from spinning. A round also takes 30 ms per entry
                    ' inside HasValues.
                    DelayRunner.Run(50, False, DelayRunner.Delay)
                Loop
            End Sub

            Friend Sub 手动()
                Try
                    ' An empty list skips both the sync and the event. Otherwise ValueChanged is
                    ' raised even if no entry reported a change.
                    If ListCounter.Run(BindingListReader.Run(Me, BindingListReader.GetList), ListCounter.Count) <> 0 Then
                        For Each D变量 As Value In BindingListReader.Run(Me, BindingListReader.GetList)
                            BindingStateChecker.Run(D变量, BindingStateChecker.SyncFromMember)
                        Next
                        ' Raised on the calling thread, unlike PollValues and Register, which go
                        ' through Control.Invoke.
                        RaiseEvent ValueChanged()
                    End If
                Catch ex As Exception
                End Try
            End Sub

            Friend Sub Register(单个变量 As Value)
                ' The event fires only when this entry reports a sync. There is no Try here, so
                ' _stateHolder must be set and have a handle before this is called.
                If BindingStateChecker.Run(单个变量, BindingStateChecker.SyncFromMember) Then
                    DirectCast(_stateHolder, Control).Invoke(New CrossAppDomainDelegate(AddressOf RaiseValueChanged))
                End If
            End Sub

            Private Sub RaiseValueChanged()
                RaiseEvent ValueChanged()
            End Sub

            Friend Sub BindProperties(实例 As Object)
                Try
                    ' The public, non-public, instance and static flags include private and shared
                    ' fields.
                    Dim 字段集合 As FieldInfo() = FieldLister.Run(TypeReader.Run(实例, TypeReader.ObjectType), BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, FieldLister.GetFields)
                    For Each 字段 As FieldInfo In 字段集合
                        ' Each member has its own Try, so one failing member does not stop the
                        ' rest from binding.
                        Try
                            ' Only members whose trimmed name is in _ignoredPropertyNames are
                            ' bound here.
                            If _ignoredPropertyNames.Contains(NameReader.Run(NameReader.Run(字段, NameReader.MemberName), NameReader.TrimmedName)) Then
                                If Not TypeChecker.Run(TypeReader.Run(字段, TypeReader.FieldType), TypeChecker.Check01) Then
                                    ' Field entries pass True and the current field value. The
                                    ' last three arguments are checks on the field type, the final
                                    ' one comparing its full name with a decoded string.
                                    ListAdder.Run(BindingListReader.Run(Me, BindingListReader.GetList), New Value(实例, 字段, FieldValueGetter.Run(字段, 实例, FieldValueGetter.GetValue), True, TypeChecker.Run(TypeReader.Run(字段, TypeReader.FieldType), TypeChecker.Check02), TypeChecker.Run(TypeReader.Run(字段, TypeReader.FieldType), TypeChecker.Check03), NameReader.Run(TypeReader.Run(字段, TypeReader.FieldType), NameReader.TypeFullName) = SlotHolder107.Run(32406, SlotHolder107.Decoder)), ListAdder.Add)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim 属性集合 As PropertyInfo() = PropertyLister.Run(TypeReader.Run(实例, TypeReader.ObjectType), BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, PropertyLister.GetProperties)
                    For Each 属性 As PropertyInfo In 属性集合
                        Try
                            If _ignoredPropertyNames.Contains(NameReader.Run(NameReader.Run(属性, NameReader.MemberName), NameReader.TrimmedName)) Then
                                ' Property entries pass False, read the value with no index
                                ' arguments, and skip the Check01 filter that fields go through.
                                ListAdder.Run(BindingListReader.Run(Me, BindingListReader.GetList), New Value(实例, 属性, PropertyValueGetter.Run(属性, 实例, Nothing, PropertyValueGetter.GetValue), False, TypeChecker.Run(TypeReader.Run(属性, TypeReader.PropertyType), TypeChecker.Check02), TypeChecker.Run(TypeReader.Run(属性, TypeReader.PropertyType), TypeChecker.Check03), NameReader.Run(TypeReader.Run(属性, TypeReader.PropertyType), NameReader.TypeFullName) = SlotHolder107.Run(32406, SlotHolder107.Decoder)), ListAdder.Add)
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
                    For Each D变量 As Value In BindingListReader.Run(Me, BindingListReader.GetList)
                        ' The loop does not stop at the first True, so every entry is synced on
                        ' each call.
                        If BindingStateChecker.Run(D变量, BindingStateChecker.SyncFromMember) Then
                            结果 = True
                        End If
                        ' A list of 10 entries therefore takes at least 300 ms per call.
                        ThreadSleeper.Run(30, ThreadSleeper.Sleep)
                    Next
                    Return 结果
                Catch ex As Exception
                    ' Any exception yields False, so a failed round raises no event.
                    Return False
                End Try
            End Function

            Public Sub Apply()
                ListClearer.Run(BindingListReader.Run(Me, BindingListReader.GetList), ListClearer.Clear)
                _items.Clear()
            End Sub
        End Class
    End Class
End Namespace

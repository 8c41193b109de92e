' Holds the settings for a numeric editor and runs a modal text editor dialog. The text editor
' copies its settings into a new 文本编辑Frm, shows it modally with or without an owner window, and on
' OK writes the chosen text to 编辑后的文本. All public show overloads go through one private method,
' and some first store a default text.
Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展

        Partial Public Class 数值编辑器

            Public Property 最大值 As Object = Decimal.MaxValue
            Public Property 最小值 As Object = Decimal.MinValue
            Public Property 默认输入值() As Decimal = 0
            Public Property 编辑后的数值() As Decimal = 0
            Public Property 只允许输入整数() As Boolean = True
            Public Property 说明() As String = Nothing

            ''' <summary>
            ''' 对话框注意宿主
            ''' </summary>
            Private 宿主 As IWin32Window = Nothing

            ''' <summary>
            ''' 默认值 is an Integer, so omitting it gives 0, which widens into the Decimal 默认输入值; the
            ''' Decimal bounds are stored boxed in the Object properties.
            ''' </summary>
            Public Sub New(ByVal 说明 As String, ByVal 最小值 As Decimal, ByVal 最大值 As Decimal, Optional ByVal 只允许输入整数 As Boolean = True, Optional ByVal 默认值 As Integer = Nothing)

                Me.最大值 = 最大值
                Me.最小值 = 最小值
                Me.默认输入值 = 默认值
                Me.只允许输入整数 = 只允许输入整数
                Me.说明 = 说明
            End Sub
        End Class


        ''' <summary>
        ''' 是一个功能完善的对话框文本编辑器
        ''' </summary>
        Partial Public Class 文本编辑器

            Private 宿主 As IWin32Window

            ''' <summary>
            ''' Builds a new form on every call and disposes it before returning. Settings are
            ''' applied before 刷新界面 so the refresh sees them.
            ''' </summary>
            Private Function 显示对话框(Optional ByVal 宿主 As IWin32Window = Nothing) As DialogResult
                Dim 编辑窗口 As New 文本编辑Frm()
                编辑窗口.手动输入复选框.Checked = Me.手动输入
                If Me.默认输入文本 IsNot Nothing Then
                    编辑窗口.文本框.Text = Me.默认输入文本
                    编辑窗口.下拉框.Text = Me.默认输入文本
                End If
                If Me.说明 IsNot Nothing Then
                    编辑窗口.说明标签.Text = Me.说明
                End If
                编辑窗口.文本框.Font = Me.字体
                编辑窗口.IsReadOnly = Me.只读
                If Me.自动完成列表 IsNot Nothing Then
                    ' An empty list is skipped, so no candidates are added and the text box path
                    ' is used after OK.
                    If Me.自动完成列表.Count <> 0 Then
                        编辑窗口.候选项.AddRange(Me.自动完成列表.ToArray())
                    End If
                End If
                If Me.允许切换 Then
                    编辑窗口.手动输入复选框.Visible = True
                End If
                编辑窗口.刷新界面()
                Dim 结果 As DialogResult
                If 宿主 Is Nothing Then
                    结果 = 编辑窗口.ShowDialog()
                Else
                    结果 = 编辑窗口.ShowDialog(宿主)
                End If
                ' 编辑后的文本 changes only on OK and is read before the form is disposed. If the box is
                ' unchecked and the list has 3 items, the drop-down text is used; with no list it
                ' falls back to the text box.
                If 结果 = DialogResult.OK Then
                    If 编辑窗口.手动输入复选框.Checked Then
                        Me.编辑后的文本 = 编辑窗口.文本框.Text
                    ElseIf Me.自动完成列表 IsNot Nothing AndAlso Me.自动完成列表.Count <> 0 Then
                        Me.编辑后的文本 = 编辑窗口.下拉框.Text
                    Else
                        Me.编辑后的文本 = 编辑窗口.文本框.Text
                    End If
                End If
                编辑窗口.Dispose()
                Return 结果
            End Function

            Public Function ShowDialog(Optional ByVal 宿主 As IWin32Window = Nothing) As DialogResult
                Return 显示对话框(宿主)
            End Function

            Public Function 显示编辑器(Optional ByVal 宿主 As IWin32Window = Nothing) As DialogResult
                Return 显示对话框(宿主)
            End Function


            ''' <summary>
            ''' The default text stays stored on the instance, so later calls without an argument
            ''' show it again.
            ''' </summary>
            Public Function 显示编辑器(ByVal 默认输入文本 As String) As DialogResult
                Me.默认输入文本 = 默认输入文本
                Return 显示对话框(Me.宿主)
            End Function

            Public Function ShowDialog(ByVal 宿主 As IWin32Window, ByVal 默认输入文本 As String) As DialogResult
                Me.默认输入文本 = 默认输入文本
                Return 显示对话框(宿主)
            End Function

            Public Function ShowDialog(ByVal 默认输入文本 As String) As DialogResult
                Me.默认输入文本 = 默认输入文本
                Return 显示对话框(Me.宿主)
            End Function

        End Class


    End Module
End Namespace

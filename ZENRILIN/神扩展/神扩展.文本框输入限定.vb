' Restricts what a registered text box accepts by inspecting each key-down event. The sender is
' looked up in _restrictedTextBoxes to get its TextBox输入方式 mode, and unregistered or 不限制 boxes are
' left alone. A paste through Ctrl+V or the Apps key first filters the clipboard text against
' _allowedCharacters, and rewrites the clipboard when anything is dropped. Other keys are reduced
' to one character taken from their Keys name. That character is checked against
' _allowedCharacters and then against the mode's letter, digit and period rules, and the outcome
' is written through the late-bound e.SuppressKeyPress and e.Handled.
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Convert
Imports ZENRILIN.扩展数据
Imports ZENRILIN.一般类封装
Imports ZENRILIN


Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展
        '-----------------------------------------------------------------------------------------------------------
        '| 文本框输入限定
        '-----------------------------------------------------------------------------------------------------------
        Private Sub HandleKeyDown(ByVal b As Object, ByVal e As Object)
            Dim 第一个被限制的框体 As DORVAZO.键值II(Of TextBox, TextBox输入方式)
            Dim 输入模式 As TextBox输入方式
            Dim 内容字符串 As String
            Dim 包含点 As Boolean
            Dim 数组 As List(Of String)
            Dim 按键 As String
            Dim 文本框 As TextBox
            Dim 捕捉键 As Keys
            Dim 需要拷贝的字符串 As String
            Dim 需提取的次数 As Integer
            Dim 单字符 As Char
            Dim 单次拷贝的情况 As String
            Dim 单次拷贝字符 As Char
            Dim 计数器 As Integer

            第一个被限制的框体 = 其中一个(Of DORVAZO.键值II(Of TextBox, TextBox输入方式))(_restrictedTextBoxes, Function(条件)
                                                                                                      Return 条件.值 Is b
                                                                                                  End Function)
            ' A sender that is not in _restrictedTextBoxes has no restriction, so the key passes
            ' untouched.
            If 不存在(第一个被限制的框体) Then Return
            输入模式 = 第一个被限制的框体.值2
            ' 不限制 means the box is registered but has no restriction.
            If 输入模式 = TextBox输入方式.不限制 Then Return

            捕捉键 = e.KeyCode
            内容字符串 = 捕捉键.ToString()
            捕捉键 = e.KeyCode

            '==========================================================================================================
            '| 键盘控键试图判断，有限制操作在此处开始
            '==========================================================================================================
            Select Case 捕捉键
                ' Navigation, editing and modifier keys return before any check, so Backspace,
                ' Delete and the arrows always work in restricted boxes.
                Case Keys.Back, Keys.ControlKey, Keys.End, Keys.Home, Keys.Left, Keys.Up, Keys.Right, Keys.Down,
                     Keys.Insert, Keys.Delete, Keys.LShiftKey, Keys.RShiftKey, Keys.LControlKey, Keys.RControlKey,
                     Keys.Shift, Keys.Control
                    Return
                ' Both minus keys are mapped to one string, and both period keys to another, so
                ' later checks see the same value whichever key produced it.
                Case Keys.Subtract, Keys.OemMinus
                    内容字符串 = "UNREADABLE_A"
                Case Keys.Decimal, Keys.OemPeriod
                    内容字符串 = "."
            End Select

            包含点 = False
            数组 = New List(Of String)()

            ' The Apps key is treated like a paste, with the clipboard text filtered character by
            ' character; here 包含点 means a character was dropped, not that a period was seen.
            If e.KeyCode = Keys.Apps Then
                包含点 = False
                ClearStrings(数组)
                需要拷贝的字符串 = 剪切板.文本
                需提取的次数 = 0

                Do While 需提取的次数 < 需要拷贝的字符串.Length
                    单字符 = 需要拷贝的字符串(需提取的次数)

                    If _allowedCharacters.Contains(单字符) Then
                        数组.Add(单字符)
                    Else
                        包含点 = True
                    End If

                    需提取的次数 += 1
                Loop

                ' The clipboard is rewritten only when something was dropped: it is cleared, then
                ' set to the kept characters if any remain. If nothing was dropped, processing
                ' falls through to the normal key checks.
                If 包含点 Then
                    Clipboard.Clear()
                    If GetStringCount(数组) <> 0 Then
                        Clipboard.SetText(合并成字符串(数组, ""))
                    End If
                    Return
                End If
            End If

            ' Ctrl+V runs the same filter but always returns afterwards, whether or not the
            ' clipboard was rewritten. For example, three copied characters with one disallowed
            ' leave a two-character clipboard.
            If e.KeyCode = Keys.V Then
                If e.Control Then
                    包含点 = False
                    ClearStrings(数组)
                    单次拷贝的情况 = 剪切板.文本
                    计数器 = 0

                    Do While 计数器 < 单次拷贝的情况.Length
                        单次拷贝字符 = 单次拷贝的情况(计数器)

                        If Not _allowedCharacters.Contains(单次拷贝字符) Then
                            包含点 = True
                        Else
                            数组.Add(单次拷贝字符)
                        End If

                        计数器 += 1
                    Loop

                    If 包含点 Then
                        Clipboard.Clear()
                        If 数组.Count = 0 Then Return
                        Clipboard.SetText(合并成字符串(数组, ""))
                        Return
                    End If
                    Return
                End If
            End If

            按键 = 内容字符串.Substring(内容字符串.Length - 1)

            ' 按键 is the last character of the key's name, so Keys.D5 gives "5", Keys.NumPad3 gives
            ' "3" and Keys.A gives "A". The key is rejected when its name starts with neither
            ' tested prefix and 按键 is not allowed, or when Shift is held with a digit.
            If (Not 内容字符串.StartsWith("UNREADABLE_B") AndAlso Not 内容字符串.StartsWith("UNREADABLE_C") AndAlso Not _allowedCharacters.Contains(按键)) OrElse (e.Shift AndAlso Char.IsDigit(CChar(按键))) Then
                e.SuppressKeyPress = True
                e.Handled = True
                Return
            End If

            文本框 = DirectCast(b, TextBox)

            ' In 数字和点 mode a second period is suppressed. A first period returns early, before the
            ' mode switch, with SuppressKeyPress unset and Handled not set.
            If 输入模式 = TextBox输入方式.数字和点 Then
                If 按键 = "." AndAlso 文本框.Text.Contains(".") Then
                    e.SuppressKeyPress = True
                    e.Handled = True
                    Return
                End If
                If 按键 = "." Then Return
            End If

            ' Each mode sets SuppressKeyPress from a character test on 按键: a key that fails the
            ' test is suppressed, and one that passes is not.
            Select Case 输入模式
                Case TextBox输入方式.英文
                    e.SuppressKeyPress = Not Char.IsLetter(CChar(按键))

                Case TextBox输入方式.数字
                    e.SuppressKeyPress = Not Char.IsDigit(CChar(按键))
                    ' A box whose text already starts with the minus string rejects another one.
                    ' When the caret is at position 0 and the text holds no minus string yet, the
                    ' key is allowed and the method returns before Handled is set.
                    If 按键 = "UNREADABLE_A" AndAlso 文本框.Text.StartsWith("UNREADABLE_A") Then
                        e.SuppressKeyPress = True
                    End If
                    If 按键 = "UNREADABLE_A" AndAlso 文本框.SelectionStart = 0 AndAlso Not 文本框.Text.Contains("UNREADABLE_A") Then
                        e.SuppressKeyPress = False
                        Return
                    End If

                Case TextBox输入方式.数字和英文
                    e.SuppressKeyPress = Not Char.IsLetterOrDigit(CChar(按键))

                Case TextBox输入方式.数字和点
                    e.SuppressKeyPress = Not Char.IsDigit(CChar(按键)) AndAlso 按键 <> "."
                    If 按键 = "UNREADABLE_A" AndAlso 文本框.Text.StartsWith("UNREADABLE_A") Then
                        e.SuppressKeyPress = True
                    End If
                    If 按键 = "UNREADABLE_A" AndAlso 文本框.SelectionStart = 0 AndAlso Not 文本框.Text.Contains("UNREADABLE_A") Then
                        e.SuppressKeyPress = False
                        Return
                    End If

                Case TextBox输入方式.英文和点
                    e.SuppressKeyPress = Not Char.IsLetter(CChar(按键)) AndAlso 按键 <> "."

                Case TextBox输入方式.数字英文和点
                    e.SuppressKeyPress = Not Char.IsLetterOrDigit(CChar(按键)) AndAlso 按键 <> "."
                    If 按键 = "UNREADABLE_A" AndAlso 文本框.Text.StartsWith("UNREADABLE_A") Then
                        e.SuppressKeyPress = True
                    End If
                    If 按键 = "UNREADABLE_A" AndAlso 文本框.SelectionStart = 0 AndAlso Not 文本框.Text.Contains("UNREADABLE_A") Then
                        e.SuppressKeyPress = False
                        Return
                    End If
            End Select

            ' Handled is set for every key that reaches the end of the switch, whether or not the
            ' mode suppressed it.
            e.Handled = True
        End Sub
    End Module
End Namespace

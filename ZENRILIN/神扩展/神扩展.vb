' Shared helpers for a Windows Forms application: named constants for booleans, separators and
' millisecond durations, bit-reading extensions for the eight integer types, clock properties,
' list reordering, registry and console-window helpers, color-to-text formatting and extraction of
' values between bracket tags. Most members stand alone. The registry read and write helpers
' forward to routines for HKEY_CURRENT_USER. The module's fields are all created when the module
' is first used, so the single-instance mutex is requested at that moment.
Imports Microsoft.Win32
Imports ZENRILIN.Win32API

Namespace ZENRILIN.神扩展
Partial Module 神扩展
    Private _restrictedTextBoxes As New DORVAZO.DualValueEntryCollection(Of TextBox, TextBox输入方式)
    Private _allowedCharacters As String = ""

#Region "不确定"
    Public Const OkText As String = "OK"
#End Region

#Region "自定义事件"
    Public Event 完成编辑 As ListView完成编辑EventHandler
#End Region

#Region "常量"

#Region "常量_分隔符"
    Public Const 双引号 As Char = """"c
    Public Const 单引号 As Char = "'"c
    Public Const 空格 As Char = " "c
    Public Const 成功 As Boolean = True
    Public Const 失败 As Boolean = Not 成功
    Public Const 是 As Boolean = True
    Public Const 否 As Boolean = Not 是
    Public Const 可以 As Boolean = True
    Public Const 不可以 As Boolean = Not 可以
    Public Const 能 As Boolean = True
    Public Const 不能 As Boolean = Not 能
    Public Const 是的 As Boolean = True
    Public Const 不是的 As Boolean = Not 是的
    Public Const 回车换行 As String = vbNewLine
    ''' <summary>
    ''' Durations are in milliseconds, for example 一小时 is 1000 * 60 * 60 = 3,600,000. The largest,
    ''' 十二小时, is 43,200,000, which still fits in an Integer.
    ''' </summary>
    Public Const 一小时 As Integer = (1000 * 60) * 60
    Public Const 两小时 As Integer = (1000 * 60) * 120
    Public Const 三小时 As Integer = (1000 * 60) * 180
    Public Const 四小时 As Integer = (1000 * 60) * 240
    Public Const 五小时 As Integer = (1000 * 60) * 300
    Public Const 六小时 As Integer = (1000 * 60) * 360
    Public Const 七小时 As Integer = (1000 * 60) * 420
    Public Const 八小时 As Integer = (1000 * 60) * 480
    Public Const 九小时 As Integer = (1000 * 60) * 540
    Public Const 十小时 As Integer = (1000 * 60) * 600
    Public Const 十一小时 As Integer = (1000 * 60) * 660
    Public Const 十二小时 As Integer = (1000 * 60) * 720
    Public Const 一分钟 As Integer = 1000 * 60
    Public Const 两分钟 As Integer = 1000 * 120
    Public Const 三分钟 As Integer = 1000 * 180
    Public Const 四分钟 As Integer = 1000 * 240
    Public Const 五分钟 As Integer = 1000 * 300
    Public Const 六分钟 As Integer = 1000 * 360
    Public Const 七分钟 As Integer = 1000 * 420
    Public Const 八分钟 As Integer = 1000 * 480
    Public Const 九分钟 As Integer = 1000 * 540
    Public Const 十分钟 As Integer = 1000 * 600
    Public Const 一秒 As Integer = 1000
    Public Const 两秒 As Integer = 1000 * 2
    Public Const 三秒 As Integer = 1000 * 3
    Public Const 四秒 As Integer = 1000 * 4
    Public Const 五秒 As Integer = 1000 * 5
    Public Const 六秒 As Integer = 1000 * 6
    Public Const 七秒 As Integer = 1000 * 7
    Public Const 八秒 As Integer = 1000 * 8
    Public Const 九秒 As Integer = 1000 * 9
    Public Const 十秒 As Integer = 1000 * 10
    Public Const 值一 As Integer = 1
    Public Const 值二 As Integer = 2
    Public Const 值三 As Integer = 3
#End Region

#Region "常量_分隔符"
    Public Const 回车 As String = vbNewLine
    Public Const 逗号 As Char = ","c
    Public Const 句号 As Char = "。"c
#End Region

#End Region

#Region "声明常量 | 三态"

    Public tState As 三态值

#End Region

    Private _controlPens As New DORVAZO.DualValueEntryCollection(Of Control, Pen)
    Private _dragDropNodes As New List(Of TV节点拖放)
    Private _isFirstInstance As Boolean = False
    ''' <summary>
    ''' The mutex is named after the product and requests initial ownership. Its constructor writes
    ''' to _isFirstInstance whether this process created it, so the field is True only in the
    ''' process that created the mutex first.
    ''' </summary>
    Private _singleInstanceMutex As New Threading.Mutex(True, Application.ProductName, _isFirstInstance)
    ''' <summary>
    ''' The seed is only the millisecond part of the current time, a value from 0 to 999.
    ''' </summary>
    Private _random As New Random(Now.Millisecond)
    Private _gridRowColors As New DORVAZO.TripleEntryCollection(Of DataGridView, Color, Color)
    Private ReadOnly _cipher As New DS密法
    Public ReadOnly 空值 As Object = Nothing

#Region "声明常量 | 时间"
    ''' <summary>
    ''' 总计划时长
    ''' </summary>
    Private ReadOnly _stopwatch As New Stopwatch
#End Region

#Region "神扩展 | 重载扩展点符号(位)"

#Region "有符号整数"

    ''' <summary>
    ''' 取Int32位值(16位)
    ''' </summary>
    ''' <param name="D">指定的数值</param>
    ''' <param name="位置">从0开始</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 取位(D As Integer, 位置 As Short) As Short
        ' VB masks an Integer shift count to its low five bits, so 位置 33 reads the same bit as 位置
        ' 1. For example, D = 6 (binary 110) with 位置 1 gives 3 And 1 = 1. Negative values shift
        ' arithmetically, so high positions return the sign bit.
        Return (D >> 位置) And 1
    End Function

    ''' <summary>
    ''' 取Int16位值(8位)
    ''' </summary>
    ''' <param name="D">指定的数值</param>
    ''' <param name="位置">从0开始</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 取位(D As Short, 位置 As Short) As Short
        Return (D >> 位置) And 1
    End Function

    ''' <summary>
    ''' 取SByte位值(8位)
    ''' </summary>
    ''' <param name="D">指定的数值</param>
    ''' <param name="位置">从0开始</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 取位(D As SByte, 位置 As Short) As Short
        Return (D >> 8 >> 位置) And 1
    End Function

    ''' <summary>
    ''' 取Int64位值
    ''' </summary>
    ''' <param name="D">指定的数值</param>
    ''' <param name="位置">从0开始</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 取位(D As Long, 位置 As Short) As Short
        ' A Long shift count is masked to six bits, so positions 0 to 63 are distinct and 64 wraps
        ' to 0.
        Return (D >> 位置) And 1
    End Function
#End Region

#Region "无符号整数"

    ''' <summary>
    ''' 取UInt32位值
    ''' </summary>
    ''' <param name="D">指定的数值</param>
    ''' <param name="位置">从0开始</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 取位(D As UInt32, 位置 As Short) As Short
        Return (D >> 位置) And 1
    End Function

    ''' <summary>
    ''' 取UInt16位值
    ''' </summary>
    ''' <param name="D">指定的数值</param>
    ''' <param name="位置">从0开始</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 取位(D As UInt16, 位置 As Short) As Short
        Return (D >> 位置) And 1
    End Function

    ''' <summary>
    ''' 取Byte位值
    ''' </summary>
    ''' <param name="D">指定的数值</param>
    ''' <param name="位置">从0开始</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 取位(D As Byte, 位置 As Short) As Short
        Return (D >> 8 >> 位置) And 1
    End Function

    ''' <summary>
    ''' 取UInt64位值
    ''' </summary>
    ''' <param name="D">指定的数值</param>
    ''' <param name="位置">从0开始</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 取位(D As UInt64, 位置 As Short) As Short
        Return (D >> 位置) And 1
    End Function

#End Region

#End Region

    Public ReadOnly Property 当前年 As Integer
        Get
            ' Each property reads the clock separately, so several of them read one after another
            ' can straddle a boundary such as midnight.
            Return Now.Year
        End Get
    End Property
    Public ReadOnly Property 当前月 As Integer
        Get
            Return Now.Month
        End Get
    End Property
    Public ReadOnly Property 当前日 As Integer
        Get
            Return Now.Day
        End Get
    End Property
    Public ReadOnly Property 当前时 As Integer
        Get
            Return Now.Hour
        End Get
    End Property
    Public ReadOnly Property 当前分 As Integer
        Get
            Return Now.Minute
        End Get
    End Property
    Public ReadOnly Property 当前秒 As Integer
        Get
            Return Now.Second
        End Get
    End Property
    Public ReadOnly Property 当前星期 As Integer
        Get
            ' DayOfWeek converts to 0 for Sunday through 6 for Saturday.
            Return Now.DayOfWeek
        End Get
    End Property

#Region "神扩展 | 重载移位排序"
    ''' <summary>
    ''' 将指定的项前移一.若已是第一个,则不变
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="L">要操作的List集合</param>
    ''' <param name="当前项">要前移的项</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 前移(Of T As Class)(L As List(Of T), 当前项 As T) As List(Of T)
        Dim 当前位置 = -1
        Dim 上一个位置 = -1

        ' If the item occurs more than once, the last match sets the positions. A match at index 0
        ' ends the method at once and returns L itself. If nothing matches, both positions stay
        ' -1.
        For i = 0 To L.Count - 1
            If Object.Equals(L(i), 当前项) Then
                If i = 0 Then Return L
                当前位置 = i
                上一个位置 = 当前位置 - 1
            End If
        Next

        Dim 结果 As List(Of T)
        结果 = New List(Of T)
        ' The result is always a new list and L is left unchanged. For [A,B,C] and item C, the
        ' positions are 2 and 1, giving [A,C,B]. When the item was not found, this loop only
        ' copies L.
        For i = 0 To L.Count - 1
            If i = 上一个位置 Then
                结果.Add(当前项)
            ElseIf i = 当前位置 Then
                结果.Add(L(上一个位置))
            Else
                结果.Add(L(i))
            End If
        Next

        Return 结果
    End Function

    ''' <summary>
    ''' 将指定的项后移一.若已是最后一个,则不变
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="L">要操作的List集合</param>
    ''' <param name="当前项">要后移的项</param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 后移(Of T As Class)(L As List(Of T), 当前项 As T) As List(Of T)
        Dim 当前位置 = -1
        Dim 下一个位置 = -1

        ' This mirrors 前移. If the scan reaches a match at the last index, it returns L unchanged.
        ' Otherwise the last match decides the positions.
        For i = 0 To L.Count - 1
            If Object.Equals(L(i), 当前项) Then
                If i = L.Count - 1 Then Return L
                当前位置 = i
                下一个位置 = 当前位置 + 1
            End If
        Next

        Dim 结果 As New List(Of T)
        ' For [A,B,C] and item A, the positions are 0 and 1, giving [B,A,C]. The result is a fresh
        ' list.
        For i = 0 To L.Count - 1
            If i = 下一个位置 Then
                结果.Add(当前项)
            ElseIf i = 当前位置 Then
                结果.Add(L(下一个位置))
            Else
                结果.Add(L(i))
            End If
        Next

        Return 结果
    End Function

#End Region

    Public Function 读注册表(应用程序名称 As String, 节点名称 As String, 键名称 As String, Optional 不存在时返回 As Object = Nothing) As String
        Return 读注册表_HKEY_CURRENT_USER(应用程序名称, 节点名称, 键名称, 不存在时返回)
    End Function
    Public Sub 写注册表(应用程序名称 As String, 节点名称 As String, 键名称 As String, 要写入的值 As String)
        写注册表_HKEY_CURRENT_USER(应用程序名称, 节点名称, 键名称, If(要写入的值 Is Nothing, "", 要写入的值))
    End Sub
    Public Sub 移动当前控制台窗口到(左边 As Integer, 顶部 As Integer, Optional 宽度 As Integer = -1, Optional 高度 As Integer = -1)
        Dim 控制台窗口范围 As RECT
        ' Failures are swallowed, so the method returns without moving the window.
        Try
            Dim 控制台窗口句柄 As IntPtr = GetConsoleWindow()
            ' GetConsoleWindow returns zero when the process has no console attached.
            If 控制台窗口句柄 = IntPtr.Zero Then Return
            GetWindowRect(控制台窗口句柄, 控制台窗口范围)
            ' Passing -1 for any argument keeps that part of the current window rectangle. With
            ' Left 100 and Right 900, a 宽度 of -1 becomes 800. The final True asks the window to
            ' repaint.
            MoveWindow(控制台窗口句柄, If(左边 = -1, 控制台窗口范围.Left, 左边), If(顶部 = -1, 控制台窗口范围.Top, 顶部), If(宽度 = -1, 控制台窗口范围.Right - 控制台窗口范围.Left, 宽度), If(高度 = -1, 控制台窗口范围.Bottom - 控制台窗口范围.Top, 高度), 是)
        Catch ex As Exception
        End Try
    End Sub
    Sub 清理注册表(应用程序名称 As String)
        Try
            ' The key is opened for writing so its subtree can be deleted. If the path is absent,
            ' Key1 is Nothing and the next call throws, which the Catch reports.
            Using Key1 = Registry.CurrentUser.OpenSubKey("Console\HKEY_CURRENT_USER\Software\Microsoft", True)
                Dim Key2 = Key1.OpenSubKey(应用程序名称)
                If 不存在(Key2) Then Return
                ' Key2 is closed before its tree is deleted. The Using block disposes Key1 again
                ' after the explicit Close.
                Key2.Close()
                Key1.DeleteSubKeyTree(应用程序名称)
                Key1.Close()
            End Using
        Catch ex As Exception
            ' The first argument acts as a format string and the remaining values as its
            ' arguments.
            Console.WriteLine("清理注册表(String)" & ex.ToString, "", "", Nothing)
        End Try
    End Sub
    <Runtime.CompilerServices.Extension>
    Public Function RGB值(C As Drawing.Color) As String
        ' Color.FromArgb(255,10,20,30) gives "R10,G20,B30", and ARGB值 gives "A255,R10,G20,B30".
        Return $"R{C.R},G{C.G},B{C.B}"
    End Function
    <Runtime.CompilerServices.Extension>
    Public Function ARGB值(C As Drawing.Color) As String
        Return $"A{C.A},R{C.R},G{C.G},B{C.B}"
    End Function
    <Runtime.CompilerServices.Extension>
    Public Function 提取值(S As String, Key As String) As String
        Try
            If String.IsNullOrEmpty(S) Then Return Nothing
            If S.IndexOf($"[{Key}]") = -1 Then Return Nothing

            ' For "x[name]abc[/name]y" and Key "name", the opening tag is at 1 and the closing tag
            ' at 10. The substring of length 9 is "[name]abc", and removing the tags leaves "abc".
            ' A missing closing tag, or one that comes before the opening tag, makes the length
            ' negative; Substring then throws, the Catch absorbs it, and the method returns
            ' Nothing.
            Return S.Substring(S.IndexOf($"[{Key}]"), S.IndexOf($"[/{Key}]") - S.IndexOf($"[{Key}]")).Replace($"[{Key}]", "").Replace($"[/{Key}]", "")
        Catch ex As Exception
        End Try
        ' Reached only after an exception, so a null or empty S, a missing opening tag and a bad
        ' range all return Nothing.
        Return Nothing
    End Function

End Module
End Namespace

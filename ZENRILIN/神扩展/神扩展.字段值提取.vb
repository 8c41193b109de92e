' Extension helpers that append text to a RichTextBox across threads, convert paths through API
' wrappers, crop bitmaps, test strings and collections for content, register TreeView drag-drop,
' split quote-aware text and pull key:value fields from multi-line text. The two public
' field-extraction overloads both feed one private worker with an array of strings to strip.
' Drag-drop registration keeps its TV节点拖放 objects in the shared _dragDropNodes collection. Taskbar
' flashing hands its loop to 异步执行 and marshals each flash back to the form with Invoke.
Imports ZENRILIN
Imports ZENRILIN.Win32
Imports System.CodeDom.Compiler
Imports Microsoft.Win32
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Security.Cryptography

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    <Extension>
    Public Sub 追加到文本结尾(RT As RichTextBox, 追加字符串 As String, Optional 追加回车换行 As Boolean = True, Optional 光标转移到结尾 As Boolean = True)
        ' Off the UI thread, the method re-enters itself through Invoke with the same arguments,
        ' so the append and caret move run on the control's owning thread.
        If RT.InvokeRequired Then
            RT.Invoke(New Action(Sub() 追加到文本结尾(RT, 追加字符串, 追加回车换行, 光标转移到结尾)))
        Else
            RT.AppendText(追加字符串 & If(追加回车换行, vbCrLf, ""))
            If 光标转移到结尾 Then
                ' Moving the caret to TextLength before ScrollToCaret is what scrolls the view to
                ' the new text.
                RT.SelectionStart = RT.TextLength
                RT.ScrollToCaret()
            End If
        End If
    End Sub

    ''' <summary>
    ''' 通过API将短路径转换为长路径
    ''' </summary>
    ''' <param name="短路径"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 转换为长路径(短路径 As String) As String
        Return 转换短为长(短路径)
    End Function

    ''' <summary>
    ''' 通过API将长路径转换为短路径
    ''' </summary>
    ''' <param name="长路径"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 转换为短路径(长路径 As String) As String
        Return 转换长为短(长路径)
    End Function

#Region " Graphics扩充 "
    <Extension>
    Public Function 截取局部(源图 As Bitmap, 截取区域 As Rectangle) As Bitmap
        ' The result has the rectangle's size and source pixels are drawn at (0,0); region
        ' (10,20,30,40) yields a 30x40 bitmap holding source x 10..39, y 20..59.
        Dim C = New Bitmap(截取区域.Width, 截取区域.Height)
        Using G = Graphics.FromImage(C)
            G.DrawImage(源图, New Rectangle(0, 0, 截取区域.Width, 截取区域.Height), New Rectangle(截取区域.X, 截取区域.Y, 截取区域.Width, 截取区域.Height), GraphicsUnit.Pixel)
        End Using
        Return C
    End Function
    <Extension>
    Public Function 截取局部(源图 As Bitmap, 截取区域左边 As Integer, 截取区域上边 As Integer, 截取区域宽度 As Integer, 截取区域高度 As Integer) As Bitmap
        Return 截取局部(源图, New Rectangle(截取区域左边, 截取区域上边, 截取区域宽度, 截取区域高度))
    End Function

#End Region

    ''' <summary>
    ''' 本方法不代表就是空,可能是空格、TAB
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="包括检查Tab和空格"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> _
    Public Function 不为空(S As String, Optional 包括检查Tab和空格 As Boolean = True) As Boolean
        Dim IsNotEmpry = False
        If 包括检查Tab和空格 Then
            If S IsNot Nothing Then
                ' Tabs are removed before Trim, so two tabs and a space give length 0 and False;
                ' with the check off, any non-null string, even an empty one, returns True.
                IsNotEmpry = (S.Replace(vbTab, "").Trim().Length <> 0)
            Else
                IsNotEmpry = False
            End If
        Else
            IsNotEmpry = S IsNot Nothing
        End If
        Return IsNotEmpry
    End Function

    <Extension> _
    Public Function 不为空(IC As ICollection) As Boolean
        Dim IsEmpry = False
        If IC IsNot Nothing Then
            ' True only for a non-null collection holding at least one element; Nothing gives
            ' False.
            IsEmpry = IC.Count <> 0
        End If
        Return IsEmpry
    End Function


    ''' <summary>
    ''' 允许节点之间拖放
    ''' </summary>
    ''' <param name="Tv"></param>
    <Extension> _
    Public Sub 允许拖放节点(Tv As TreeView, 绑定拖放事件 As TV节点拖放.节点拖放完毕EventHandler)
        ' A TreeView already in the list is skipped, so a repeat call for it does not attach the
        ' new handler.
        If Not 包含(_dragDropNodes, Function(P) P.绑定的TV Is Tv) Then
            Dim 节点拖放 As New TV节点拖放()
            AddHandler 节点拖放.节点拖放完毕, 绑定拖放事件
            节点拖放.绑定TV(Tv)
            添加(_dragDropNodes, 节点拖放, False)
        End If
    End Sub


    <Extension>
    Public Sub 限定绘制区域(G As Graphics, 限定区域 As Rectangle, Optional 自动扩展边缘2像素 As Boolean = True)

        If 自动扩展边缘2像素 Then '让边缘线不会被剪辑掉
            限定区域 = New Rectangle(限定区域.X - 2, 限定区域.Y - 2, 限定区域.Width + 4, 限定区域.Height + 4)
        End If
    End Sub


    <Extension> _
    Public Function 分割并解析为字符串数组(SS As String, 分割符 As Char) As String()
        Dim 数组 As New List(Of String)
        Dim 临时 As String, 是引号对 As Boolean
        是引号对 = False
        临时 = ""
        ' Quote characters toggle the in-quotes flag and are dropped from the output; with
        ' separator ',', a,"b,c",d gives a, b,c and d.
        For I = 0 To SS.Length - 1
            Select Case SS.Substring(I, 1)
                Case """"
                    是引号对 = (Not 是引号对)
                Case Else
                    If SS.Substring(I, 1) = 分割符 Then
                        If 是引号对 Then '引号内的分隔符作为普通字符保留
                            临时 &= SS.Substring(I, 1)
                        Else
                            数组.Add(临时) '保存上一个
                            临时 = ""
                        End If
                        Continue For
                    End If
                    临时 &= SS.Substring(I, 1)
            End Select
        Next
        ' Only the last piece needs real content; empty pieces between separators are kept, so
        ' a,,b, gives a, an empty string and b.
        If (不为空(临时, True)) Then
            数组.Add(临时)
        End If
        Return 数组.ToArray
    End Function


    Private Function 提取字段值(S As String, 字段名 As String, 移除字符() As String, Optional 去除值头尾空格 As Boolean = True, Optional 当值不存在时返回 As String = Nothing) As String
        ' The key is whatever 取前 returns before ":", lowercased and trimmed, compared with the
        ' trimmed lowercase 字段名; lines without a colon are skipped and the first match returns.
        Dim 字段 As String = 字段名.ToLower().Trim()
        Dim 所有行() As String = S.分割成数组(True, True)
        For I As Integer = 0 To 所有行.Length - 1
            Dim 行 As String = 所有行(I)
            If 不包含(行, ":", True) Then
                Continue For
            End If
            If 行.取前(":").Trim().ToLower() = 字段 Then
                '提取值
                Dim 值 As String = 行.取后(":")
                ' Removal runs before Trim, so spaces left exposed by removing strings are trimmed
                ' too.
                If 去除值头尾空格 Then
                    If 移除字符 IsNot Nothing AndAlso 移除字符.Length <> 0 Then
                        Return 值.删除(移除字符).Trim()
                    Else
                        Return 值.Trim()
                    End If
                Else
                    If 移除字符 IsNot Nothing AndAlso 移除字符.Length <> 0 Then
                        Return 值.删除(移除字符)
                    Else
                        Return 值
                    End If
                End If
            End If
        Next
        ' No matching line returns this fallback, Nothing by default.
        Return 当值不存在时返回
    End Function

    ''' <summary>
    ''' 提取的字符串会移除空格 TAB回车换行等
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="字段名">行中的字段名称</param>
    ''' <param name="移除字符">值中所有包含的移除字符，默认不移除</param>
    ''' <param name="去除值头尾空格">默认会自动去掉值的中首尾空格</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension> _
    Public Function 提取字段值(S As String, 字段名 As String, 移除字符 As String, Optional 去除值头尾空格 As Boolean = True, Optional 当值不存在时返回 As String = Nothing) As String
        ' Wraps the one string in a one-element array; even Nothing gives length 1, so the worker
        ' takes its removal branch.
        Return 提取字段值(S, 字段名, New String() {移除字符}, 去除值头尾空格, 当值不存在时返回)
    End Function
    <Extension> _
    Public Function 提取字段值(S As String, 字段名 As String, Optional 去除值头尾空格 As Boolean = True, Optional 当值不存在时返回 As String = Nothing) As String
        ' An empty array makes the worker skip removal.
        Return 提取字段值(S, 字段名, New String() {}, 去除值头尾空格, 当值不存在时返回)
    End Function

    <Extension> _
    Public Function 不存在时补默认值(S As String, Optional 默认值 As String = "") As String
        ' Nothing and "" both yield 默认值; any other string, whitespace included, comes back
        ' unchanged.
        If String.IsNullOrEmpty(S) Then
            Return 默认值
        End If
        Return If(S, 默认值)
    End Function

    ''' <summary>
    ''' 闪烁任务栏中已经最小化的窗口图标 直到 宿主窗口不再最小化
    ''' </summary>
    ''' <param name="宿主窗口"></param>
    ''' <param name="闪烁次数"></param>
    ''' <remarks></remarks>
    <Extension>
    Public Sub 闪烁任务栏窗口(宿主窗口 As Form, Optional 闪烁次数 As Integer = 5)
        Try

            If 不存在(宿主窗口) Then Exit Sub
            ' Flashing starts only when the form lacks focus; the loop stops once the window is
            ' not minimized, so a window not minimized at the first check gets no flash, otherwise
            ' at most 闪烁次数 flashes about 500 ms apart.
            If Not 宿主窗口.ContainsFocus Then
                Call 异步执行(
                Sub()
                    For 次 As Integer = 1 To 闪烁次数
                        If 宿主窗口.WindowState <> FormWindowState.Minimized Then Exit For
                        宿主窗口.Invoke(New Action(Sub() FlashWindow(宿主窗口.Handle, True)))
                        Threading.Thread.Sleep(500)
                    Next
                End Sub)
            End If
        Catch ex As Exception
        End Try

    End Sub

    Public Sub CPU处理消息队列()
        ' Processes pending window messages on the calling thread, letting the UI repaint during
        ' long work on that thread.
        Application.DoEvents()
    End Sub

End Module
End Namespace

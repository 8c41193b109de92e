' Provides extension helpers used across the program. A reflection-based 合并 merges several objects
' of one type into a new instance; its list, array and collection overloads all funnel into the
' two-argument form. The file also extracts file extensions, selects and scrolls text boxes,
' appends text from any thread, and edits a SerialPort's settings through a property-grid dialog
' whose confirmed values are written back onto the port.
Imports System.IO.Ports
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports ZENRILIN.OBject
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    Public Const OK As String = "OK"
    ''' <summary>
    ''' 使用本函数合并类具有一定风险，开发者请自行判断，本函数不承担责任
    ''' 本合并现不支持：多维数组、委托、匿名委托、自定义事件
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="首个被用来合并的对象">合并后的结果将在本参数上被修改，不会发生传址，当本函数执行完毕后，本参数的值就是本函数的返回值，所以在调用本函数时，可以使用下面的写法：首个被用来合并的对象 = .合并(首个被用来合并的对象, 其他同类对象)</param>
    ''' <param name="其他同类对象">其他所有同类型对象，有几个填几个，填到null为止</param>
    Public Function 合并(Of T)(首个被用来合并的对象 As T, 其他同类对象 As List(Of T)) As T
        ' An empty list is rejected, so at least one object is always merged into the first.
        If 其他同类对象.Count = 0 Then
            Throw New Exception("请至少提供一个同类对象以合并")
        End If
        ' The result is a new instance of the first object's runtime type, built by its
        ' parameterless constructor. Fields that fall into none of the branches below keep
        ' whatever that constructor set.
        Dim 返回值 As T = CType(Activator.CreateInstance(首个被用来合并的对象.GetType()), T)
        Dim 目标类型 = 返回值.GetType
        ' Static fields are included too, so a static generic or array field is also rewritten on
        ' each call.
        Dim FLAG = BindingFlags.GetField Or BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static
        Dim 不能操作的类型 = {"System.Windows.Forms.PictureBox+ErrorIconConverter", "System.Drawing.Bitmap", "System.Windows.Forms.Timer", "System.Drawing.Brush", "System.Drawing.SolidBrush+SolidBrushConverter", "System.Drawing.Brush", "", "System.Drawing.Color+ColorConverter", "System.Drawing.Image"}
        ' Each field is routed by the first branch that matches: generic types, then arrays, then
        ' type names found in 不能操作的类型.
        Dim 字段数组 = 目标类型.GetFields(FLAG)
        For i = 0 To 字段数组.Length - 1
            Dim ziduan = 字段数组(i)
            If ziduan.FieldType.IsGenericType Then
                ' The result first takes the first object's field value. Each other object's value
                ' is then appended to it with a late-bound AddRange, so the field's type must
                ' expose AddRange at run time.
                ziduan.SetValue(返回值, ziduan.GetValue(首个被用来合并的对象))
                For Each 同类对象 In 其他同类对象
                    Dim 同类值 As Object = ziduan.GetValue(同类对象)
                    ziduan.GetValue(返回值).AddRange(同类值)
                Next
            ElseIf ziduan.FieldType.IsArray Then
                ziduan.SetValue(返回值, ziduan.GetValue(首个被用来合并的对象))
                For Each 同类对象 In 其他同类对象
                    Dim 当前数组 As Object = ziduan.GetValue(返回值)
                    Dim 同类数组 As Object = ziduan.GetValue(同类对象)
                    ' A new array of the combined length is built each pass. For example, lengths
                    ' 2 and 3 give a 5-slot array holding the current elements at indices 0–1 and
                    ' the other object's at 2–4.
                    Dim 新数组 As Array = Array.CreateInstance(ziduan.FieldType.GetElementType, 当前数组.Length + 同类数组.Length)
                    For k As Integer = 0 To 当前数组.Length - 1
                        新数组(k) = 当前数组(k)
                    Next
                    Dim 合并之前元素个数 As Integer = 当前数组.Length
                    For k As Integer = 0 To 同类数组.Length - 1
                        新数组(k + 合并之前元素个数) = 同类数组(k)
                    Next
                    ziduan.SetValue(返回值, 新数组)
                Next
            ElseIf 不能操作的类型.Contains(ziduan.FieldType.Name) Then
                ' Fields whose type Name matches the list are combined with late-bound + across
                ' all objects, starting from the first object's value.
                ziduan.SetValue(返回值, ziduan.GetValue(首个被用来合并的对象))
                For Each 同类对象 In 其他同类对象
                    Dim 当前值 As Object = ziduan.GetValue(返回值)
                    Dim 同类值 As Object = ziduan.GetValue(同类对象)
                    ziduan.SetValue(返回值, 当前值 + 同类值)
                Next
            End If
        Next
        Return 返回值
    End Function
    ''' <summary>
    ''' 使用本函数合并类具有一定风险，开发者请自行判断，本函数不承担责任，调用本函数时，数组内同类对象过多可能会导致堆栈内存溢出
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="其他同类对象">其他所有同类型对象，有几个填几个，填到null为止</param>
    ''' <returns>第一个元素会作为合并的对象</returns>
    Public Function 合并(Of T)(其他同类对象 As List(Of T)) As T
        If 其他同类对象.Count = 0 Then
            Throw New Exception("请至少提供一个同类对象以合并")
        End If
        ' The first element is split off and the rest are passed as the other objects. For
        ' example, [a, b, c] becomes 合并(a, [b, c]).
        Dim 首个被用来合并的对象 = 其他同类对象(0)
        ' With a single element, that same instance is returned rather than a new merged one.
        If 其他同类对象.Count = 1 Then Return 首个被用来合并的对象
        Dim 参数集合 = New List(Of T)
        For i = 1 To 其他同类对象.Count - 1
            参数集合.Add(其他同类对象(i))
        Next
        Return 合并(Of T)(首个被用来合并的对象, 参数集合)
    End Function
    Public Function 合并(Of T)(其他同类对象 As T()) As T
        ' The array is copied into a List so that it reaches the list overload.
        Return 合并(Of T)(New List(Of T)(其他同类对象))
    End Function
    ''' <typeparam name="T">集合的类型</typeparam>
    ''' <param name="源">用于创建新 <see cref="List(Of T)"/> 的集合</param>
    Public Function 合并(Of T)(源 As ICollection(Of T)) As T
        ' Any ICollection is copied into a List and merged the same way.
        Return 合并(Of T)(New List(Of T)(源))
    End Function
    ''' <summary>
    ''' 返回扩展名的文本，如“txt”、“dll”
    ''' </summary>
    ''' <param name="S">包含拓展名的文件名，（可带路径）</param>
    ''' <param name="转为小写">默认为false，即拓展名保持原样，如果设置为true，则会把拓展名转为小写。不管是否设置本参数，本函数都会去除拓展名中的“.”</param>
    ''' <returns>返回扩展名的文本，如“txt”、“dll”</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function 扩展名(ByVal S As String, Optional 转为小写 As Boolean = False) As String
        Dim Str As String
        ' A string with no dot yields an empty string.
        If Not S.Contains(".") Then Return ""
        ' Everything after the last dot in the whole string is taken. For example, "a\b.tar.GZ"
        ' gives "GZ", or "gz" when 转为小写 is True.
        Str = S.Substring(S.LastIndexOf(".") + 1)
        If 转为小写 Then Return Str.ToLower Else Return Str
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Sub 全选(ByVal Tb As TextBox)
        Tb.SelectAll()
    End Sub
    <System.Runtime.CompilerServices.Extension()>
    Public Sub 全选(ByVal Tb As NumericUpDown)
        ' This overload only focuses the control and passes a message to 软件.提示; it selects no
        ' text.
        Tb.Focus()
        软件.提示("启用全选失败，请检查是否升级到VS2008的FCL3.5")
    End Sub
    ''' <summary>
    ''' 滚动到文本框的最底部
    ''' </summary>
    ''' <param name="Tb">文本框</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub 滚动到末尾(ByVal Tb As TextBox)
        ' The caret is moved past the last character first, so ScrollToCaret brings the end of the
        ' text into view.
        Tb.SelectionStart = Tb.TextLength
        Tb.ScrollToCaret()
    End Sub
    ''' <summary>
    ''' 弹出一个串口配置窗口，并提供一个方法以让用户更改串口配置
    ''' </summary>
    ''' <param name="串口"></param>
    ''' <param name="宿主窗体">默认为null，传入时作为串口配置窗体的所有者</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub 打开串口配置窗口(ByRef 串口 As SerialPort, Optional 宿主窗体 As Form = Nothing)
        ' Any exception is passed on to the caller.
        Try
            ' The dialog is disposed when the Using block ends, whether or not the user confirms.
            Using S1 As New 串口配置窗口
            If 宿主窗体 IsNot Nothing Then S1.Owner = 宿主窗体
            Dim 存 As 串口通讯.配置信息 = 串口.串口()
            ' The grid is given a separate instance, 旧配置, filled from 存 by 公用函数.按地址复制, so it edits
            ' that instance rather than 存.
            Dim 旧配置 As New 串口通讯.配置信息
            公用函数.按地址复制(存, 旧配置)
            S1.Info.SelectedObject = 旧配置
            ' Values are copied back into 存 and applied to the port only when the dialog returns
            ' OK.
            If S1.ShowDialog() = DialogResult.OK Then
                Dim NewInfo As 串口通讯.配置信息 = CType(S1.Info.SelectedObject, 串口通讯.配置信息)
                公用函数.按地址复制(NewInfo, 存)
                With 串口
                    .PortName = 存.端口名
                    .Parity = 存.校验位
                    .StopBits = 存.停止位s
                    .BaudRate = 存.波特率
                    .DataBits = 存.数据位
                    ' DiscardNull is always set to False, whatever the settings hold.
                    .DiscardNull = False
                    .ReadTimeout = 存.超时
                    .Encoding = 存.编码s
                    ' RTS and DTR follow the chosen settings.
                    .RtsEnable = 存.RTS
                    .DtrEnable = 存.DTR
                End With
            End If
            End Using
        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' 在文本的末尾追加一段文本
    ''' </summary>
    ''' <param name="Tb">文本框</param>
    ''' <param name="追加字符串">要追加的文本，追加回车换行为True时会在其后追加换行符号</param>
    ''' <remarks></remarks>
    <Extension()>
    Public Sub 追加到文本结尾(ByVal Tb As System.Windows.Forms.TextBox, ByVal 追加字符串 As String, Optional 追加回车换行 As Boolean = True, Optional ByVal 光标转移到结尾 As Boolean = True)
        ' When called off the UI thread, the call re-enters itself on the control's thread through
        ' the synchronous Invoke and then returns.
        If Tb.InvokeRequired Then
            Tb.Invoke(New Action(Sub() 追加到文本结尾(Tb, 追加字符串, 追加回车换行, 光标转移到结尾)))
            Return
        End If
        ' Assigning Text replaces the whole contents with the old text plus the new part.
        Tb.Text &= 追加字符串 & If(追加回车换行, vbCrLf, "")
        If 光标转移到结尾 = True Then
            ' Moving the caret and scrolling keeps the newly appended line visible.
            Tb.SelectionStart = Tb.TextLength
            Tb.ScrollToCaret()
        End If
    End Sub
End Module
End Namespace

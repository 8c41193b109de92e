' These extension methods turn objects to and from XML or JSON through the library's serializer
' classes, and list an object's fields, properties and methods as multi-line text using
' reflection. The rest pass form requests (dragging, resizing, click-through, animation, overlays,
' shadow) on to the 窗体效果 module and related helpers. Most members are thin wrappers that keep no
' state of their own and only choose which overload to call. The deserialization helpers catch
' exceptions and return Nothing, or for JSON a fresh instance, so callers must check the result
' instead of expecting an error.
Imports ZENRILIN.所有API.Windows
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Reflection

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    ''' <summary>
    ''' T is inferred from the instance this is called on, and the bytes are decoded with 编码; any
    ''' exception from the serializer becomes Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 从Byte数组反序列化_XML格式(Of T As Class)(Obj As T, Bts As Byte(), 编码 As System.Text.Encoding) As T
        Try
            Return New ZENRILIN.反射.XML序列化().反序列化(Bts, GetType(T), 编码)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 从XML字符串反序列化_XML序列化格式(Of T As Class)(XML As String, 编码 As System.Text.Encoding) As T
        Try
            ' The string is first turned into bytes as UTF-8, then passed to the same byte-based
            ' 反序列化 overload together with 编码.
            Return New ZENRILIN.反射.XML序列化().反序列化(System.Text.Encoding.UTF8.GetBytes(XML), GetType(T), 编码)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 从文件路径反序列化_XML格式(Of T As Class)(文件路径 As String, 编码 As System.Text.Encoding) As T
        Try
            ' The serializer reads the file itself, so a missing or unreadable file ends in the
            ' Catch and returns Nothing.
            Return New ZENRILIN.反射.XML序列化().反序列化(文件路径, GetType(T), 编码)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 从Byte数组反序列化_XML格式(Of T As Class)(Bts As Byte(), 编码 As System.Text.Encoding) As T
        Try
            Return New ZENRILIN.反射.XML序列化().反序列化(Bts, GetType(T), 编码)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Json序列化(Of T As Class)(Obj As T, Optional 日期类型转换为常规字符串格式 As Boolean = True, Optional 转换后的日期字符串包含毫秒部分 As Boolean = True) As String
        ' Both date options are passed straight through to the serializer, which decides how dates
        ' and milliseconds are written.
        Return ZENRILIN.反射.Json序列化.序列化(Obj, 日期类型转换为常规字符串格式, 转换后的日期字符串包含毫秒部分)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Json反序列化(Of T As Class)(Json字符串 As String, Optional 反序列化失败时自动实例化一个新的 As Boolean = False) As T
        Try
            Dim R = ZENRILIN.反射.Json序列化.反序列化(Of T)(Json字符串)
            ' A Nothing result is replaced by a new T only when the flag is set; for example, with
            ' the flag False a Nothing result is returned as Nothing.
            Return If(反序列化失败时自动实例化一个新的 AndAlso R Is Nothing, Activator.CreateInstance(GetType(T)), R)
        Catch ex As Exception
            ' On an exception a new T is returned whatever the flag says; Activator.CreateInstance
            ' needs a public parameterless constructor, and if T has none, that call throws out of
            ' the Catch.
            Return Activator.CreateInstance(GetType(T))
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 详细信息(Of T As Class)(Obj As T, Optional 信息类型 As ZENRILIN.神扩展.信息类型 = ZENRILIN.神扩展.信息类型.字段 Or ZENRILIN.神扩展.信息类型.属性, Optional 开放类型 As ZENRILIN.神扩展.信息开放类型 = ZENRILIN.神扩展.信息开放类型.所有, Optional 枚举输出 As ZENRILIN.神扩展.枚举输出方式 = ZENRILIN.神扩展.枚举输出方式.名称, Optional 输出值类型 As Boolean = False, Optional 值自动加双引号 As Boolean = False) As String
        Try
            Dim L As New List(Of String)
            ' A null object cannot be inspected with GetType, so a single formatted line is
            ' returned instead.
            If Obj Is Nothing Then
                L.Add(String.Format(8884.文本(), Obj))
                Return ZENRILIN.神扩展.转多行字符串(L)
            End If
            ' The runtime type is used, so members of a derived class are listed even when T is a
            ' base type.
            Dim Type = Obj.GetType()
            ' Instance is always added below; without Instance or Static the Get* calls would
            ' return nothing, and static members are never listed.
            Dim 标记 As BindingFlags = BindingFlags.Default
            Select Case 开放类型
                Case 信息开放类型.公开 : 标记 = System.Reflection.BindingFlags.Public
                Case 信息开放类型.非公开 : 标记 = System.Reflection.BindingFlags.NonPublic
                Case 信息开放类型.所有 : 标记 = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic
            End Select
            标记 = 标记 Or System.Reflection.BindingFlags.Instance
            If 输出值类型 Then L.Add(String.Format(8904.文本(), Obj.GetType.Name))
            If 信息类型.HasFlag(ZENRILIN.神扩展.信息类型.字段) Then
                ' The heading line is added only when value types are being shown and the type has
                ' at least one field.
                If Type.GetFields(标记).Length Then If 输出值类型 Then L.Add(8942.文本())
                For Each FI As FieldInfo In Type.GetFields(标记)
                    If FI.FieldType.IsEnum Then
                        ' An enum's ToString gives its name, and a Flags combination gives
                        ' comma-joined names such as "A, B"; in value mode it becomes
                        ' Convert.ToInt64, so a value of 3 prints "3".
                        Dim V As String = FI.GetValue(Obj).ToString
                        ' When 枚举输出 is 值, the enum's number is written. Otherwise the name form is kept.
                        If 枚举输出 = 神扩展.枚举输出方式.值 Then V = Convert.ToInt64(FI.GetValue(Obj)).ToString()
                        L.Add(String.Format(8978.文本(), If(输出值类型, String.Format(9014.文本(), FI.FieldType.Name, 566.文本()), ""), FI.Name, If(值自动加双引号, 3670.文本(), ""), V, If(值自动加双引号, 3670.文本(), "")))
                    Else
                        ' Non-enum values are passed as objects, so String.Format uses their
                        ' ToString, and a null value prints as empty text.
                        L.Add(String.Format(8978.文本(), If(输出值类型, String.Format(9014.文本(), FI.FieldType.Name, 566.文本()), ""), FI.Name, If(值自动加双引号, 3670.文本(), ""), FI.GetValue(Obj), If(值自动加双引号, 3670.文本(), "")))
                    End If
                Next
            End If
            If 信息类型.HasFlag(ZENRILIN.神扩展.信息类型.属性) Then
                If Type.GetProperties(标记).Length Then If 输出值类型 Then L.Add(9034.文本())
                ' Properties use the same line format as fields, and each value is read through
                ' its getter with no index arguments.
                For Each PI As PropertyInfo In Type.GetProperties(标记)
                    If PI.PropertyType.IsEnum Then
                        Dim V As String = PI.GetValue(Obj, Nothing).ToString
                        If 枚举输出 = 神扩展.枚举输出方式.值 Then V = Convert.ToInt64(PI.GetValue(Obj, Nothing)).ToString()
                        L.Add(String.Format(8978.文本(), If(输出值类型, String.Format(9014.文本(), PI.PropertyType.Name, 566.文本()), ""), PI.Name, If(值自动加双引号, 3670.文本(), ""), V, If(值自动加双引号, 3670.文本(), "")))
                    Else
                        L.Add(String.Format(8978.文本(), If(输出值类型, String.Format(9014.文本(), PI.PropertyType.Name, 566.文本()), ""), PI.Name, If(值自动加双引号, 3670.文本(), ""), PI.GetValue(Obj, Nothing), If(值自动加双引号, 3670.文本(), "")))
                    End If
                Next
            End If
            If 信息类型.HasFlag(ZENRILIN.神扩展.信息类型.方法) Then
                If Type.GetMethods(标记).Length Then If 输出值类型 Then L.Add(9070.文本())
                ' DeclaredOnly is not set, so public methods inherited from base types, such as
                ' ToString, and property accessor methods are listed too.
                For Each MI As MethodInfo In Type.GetMethods(标记)
                    Dim P As String = ""
                    Dim Ps = MI.GetParameters
                    If Ps IsNot Nothing AndAlso Ps.Length Then
                        Dim L2 = New List(Of String)
                        ' Each parameter becomes a formatted name and type pair, and the pairs are
                        ' joined with the separator text into one parameter string.
                        For i = 0 To Ps.Length - 1
                            L2.Add(String.Format(9106.文本(), Ps(i).Name, Ps(i).ParameterType.Name))
                        Next
                        P = L2.ToArray.合并成字符串(2764.文本())
                    End If
                    ' The return type name is compared with a fixed text, and that choice picks
                    ' between a format with the return type and one without it.
                    Select Case MI.ReturnType.Name
                        Case 9130.文本()
                            L.Add(String.Format(9194.文本(), MI.Name, P))
                        Case Else
                            L.Add(String.Format(9142.文本(), MI.Name, P, MI.ReturnType.Name))
                    End Select
                Next
            End If
            Return 转多行字符串(L)
        Catch ex As Exception
            ' A reflection or formatting error is shown in a message box, and an empty string is
            ' returned instead of a partial list.
            ZENRILIN.调试.信息框(ex.Message, "", 572.文本(), Nothing)
            Return ""
        End Try
    End Function

    '鼠标拖动窗体的相关扩展

    ''' <summary>
    ''' 获取一个控件的父级控件，不是父级窗体，有可能窗口控件是另一个控件的子控件，而不是一个窗体的直属控件
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 父级控件(Ctl As Control) As Control
        ' This is only the immediate Parent, which can be a container control; it is Nothing when
        ' the control has no parent.
        Return Ctl.Parent
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 名称(Obj As Control) As String
        ' The control's Text is returned, not its Name property.
        Return Obj.Text
    End Function

    ''' <summary>
    ''' 设置窗体可以鼠标拖动
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 设置鼠标拖动(F As System.Windows.Forms.Form, Optional 允许鼠标拖动 As Boolean = True, Optional 点击任意位置均可拖动 As Boolean = True, Optional 排除控件类型() As System.Type = Nothing, Optional 排除控件() As System.Windows.Forms.Control = Nothing)
        ' The exclusion lists are used only when dragging from any position is enabled; otherwise
        ' the overload without them is called.
        If 点击任意位置均可拖动 Then
            ZENRILIN.窗体效果.设置鼠标拖动(F, 允许鼠标拖动, 排除控件类型, 排除控件)
        Else
            ZENRILIN.窗体效果.设置鼠标拖动(F, 允许鼠标拖动)
        End If
    End Sub
    ''' <summary>
    ''' 设置窗体的某个控件可以拖动窗体
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 设置拖动窗体(Ct As Control, Optional 可以拖动 As Boolean = True)
        ' The actual setup is handled by 窗体效果, so any hooks it attaches belong to that module.
        ZENRILIN.窗体效果.设置拖动窗体(Ct, 可以拖动)
    End Sub
    ''' <summary>
    ''' 设置窗体可以鼠标调整大小
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 设置鼠标调整大小(F As Form, Optional 允许鼠标调整大小 As Boolean = True)
        ' Both enabling and disabling go through the same 窗体效果 call, chosen by the flag.
        ZENRILIN.窗体效果.设置鼠标调整大小(F, 允许鼠标调整大小)
    End Sub
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 启用Windows7风格(F As Form)
        ZENRILIN.窗体效果.启用Windows7风格(F)
    End Sub
    ''' <summary>
    ''' 设置鼠标穿透，使得不再接收鼠标的任何指令，xp系统下如果窗体不同时设置透明度，那么会覆盖整个屏幕（也可能是高清主题的原因）
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 设置鼠标穿透(F As System.Windows.Forms.Form, Optional 允许鼠标穿透 As Boolean = True)
        ' The existing note says opacity has to be set after this call.
        ZENRILIN.窗体效果.设置鼠标穿透(F, 允许鼠标穿透)
        '透明度的设定需要在此之后
    End Sub

    '以下是动画相关的扩展

    ''' <summary>
    ''' 应用动画
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 动画(F As Form, 时长 As Integer, 动画 As ZENRILIN.Win32API.User.窗口动画)
        ' A fully transparent form is not animated at all, and the method returns before
        ' AnimateWnd is called.
        If F.Opacity = 0 Then Return
        AnimateWnd(F.Handle, 时长, 动画)
    End Sub

    '以下是窗体遮罩相关的扩展

    ''' <summary>
    ''' 关闭当前显示的所有遮罩
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 关闭窗体遮罩(宿主窗体 As Form)
        控件.Form窗体.关闭窗体遮罩(宿主窗体)
    End Sub

    ''' <summary>
    ''' 关闭指定名称的遮罩
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 关闭窗体遮罩(F As Form, 遮罩名称 As String)
        控件.Form窗体.关闭窗体遮罩(遮罩名称)
    End Sub

    ''' <summary>
    ''' 检查当前窗体是否有遮罩效果显示
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function 有窗体遮罩正在显示(宿主窗体 As Form) As Boolean
        ' The check is made by 窗体效果 for the given host form.
        Return ZENRILIN.窗体效果.有窗体遮罩正在显示(宿主窗体)
    End Function

#Region "窗体投影效果制作函数，实现无边窗体的边缘投影"

    ''' <summary>
    ''' 应用窗体投影，使用默认的半透明黑色，此方法不会设置窗体的背景，而是直接在窗体外部一圈绘制投影，要使其美观必须
    ''' 设置窗体背景色与最外部的绘制颜色一致或相近
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 应用窗体投影(要应用投影效果的窗体 As Form, Optional 投影透明度 As Single = 1)
        ' The shadow opacity is passed through unchanged; the form's background colour is not
        ' touched here.
        ZENRILIN.窗体效果.应用窗体投影(要应用投影效果的窗体, 投影透明度)
    End Sub
    ''' <summary>
    ''' 取消窗体的投影效果
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub 取消窗体投影(Fm As Form)
        ' Removal of the shadow is also handled by 窗体效果, the same module that applied it.
        ZENRILIN.窗体效果.取消窗体投影(Fm)
    End Sub

#End Region

End Module
End Namespace

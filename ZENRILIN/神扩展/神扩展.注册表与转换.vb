' Extension helpers grouped into a few themes: looking up name=value entries, reading and writing
' registry values, Chinese and width text conversion, byte slicing, naive XML tag extraction,
' saving control state as JSON, and converting images to and from Base64. Most helpers catch their
' own exceptions and signal failure with Nothing, an empty string or False. The JSON import is
' different: it rethrows. The two registry functions dispatch on the hive in the same way, opening
' the subkey read-only for reads and writable for writes, and close it once the value is handled.
' Export and import are a pair: export records only controls whose Tag is a dictionary key, and
' import hands each stored 控件值 back to the parent control.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 从一个名值对(Name=Value)字符串中提取任意值
    ''' </summary>
    ''' <param name="S">完整字符</param>
    ''' <param name="Key">要提取的值的名字</param>
    <Extension>
    <DebuggerStepThrough>
    Public Function 提取值(S As String(), Key As String) As String
        ' Any exception, such as a null entry inside the array, is swallowed, and the function
        ' returns Nothing.
        Try
            ' A missing array leaves the function without a return value, so the caller gets
            ' Nothing.
            If 不存在(S) Then Exit Function
            Dim Ss() As String = S
            ' Entries are scanned in order and the first one whose prefix matches wins, so later
            ' duplicates of the same key are ignored.
            For i = 0 To Ss.Length - 1
                Dim A = Ss(i)
                If A.以此开头($"{Key}=", True) Then
                    ' The extra "=" gives the extraction a closing marker when the value has none.
                    ' For example "Port=80" becomes "Port=80=", and the text between "Port=" and
                    ' the next "=" is "80".
                    Return (A & $"=").提取中间文本($"{Key}=", "=") 'Key=得放开头
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 从一个名值对(Name=Value)字符串中提取任意值
    ''' </summary>
    ''' <param name="S">全部字符</param>
    ''' <param name="Key">要提取的值的名字</param>
    Public Function 提取值(S As List(Of String), Key As String) As String
        Try
            ' This overload has the same behaviour as the array version: an empty source, no
            ' match, or an exception all give Nothing.
            If 不存在(S) Then Return Nothing
            For Each A In S
                If A.以此开头($"{Key}=", True) Then
                    Return (A & $"=").提取中间文本($"{Key}=", "=")
                End If
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 模拟输出，代码中随手写输出代码，编译时若操作cb.输出，忘写后面is true或false的话会报错，用这个函数就不报错，
    ''' 但是最后优化代码的过程中，记得把所有输出调用全部删掉，免得影响使用，
    ''' 如果想保留的话到时再用command set将调用改为cb.输出(true,....)
    ''' </summary>
    ''' <param name="字符串数组"></param>
    Public Sub 输出(ParamArray 字符串数组() As Object)
        ' With no arguments nothing is printed. One argument is converted to text directly, and
        ' several are merged into one string first.
        If 字符串数组.不存在 Then Exit Sub
        If 字符串数组.Length = 1 Then
            D调试输出(字符串数组(0).到文本)
        Else
            D调试输出(合并成字符串(字符串数组))
        End If
    End Sub

    ''' <summary>
    ''' 查询注册表绝对路径返回对象 没有返回值
    ''' </summary>
    ''' <param name="根节点">枚举类型:注册表的根节点路径</param>
    ''' <param name="子节点路径">该注册表的子节点路径 支持多个合并:a子节点路径 & b子节点路径 & 值名称</param>
    ''' <param name="值名称"> 要查找的值的名称</param>
    ''' <returns></returns>
    <Extension>
    Public Function 读注册表值(根节点 As RegistryHive, 子节点路径 As String, 值名称 As String) As Object
        Try
            ' Only the six hives listed below are handled. Any other RegistryHive value leaves the
            ' key as Nothing, and the function returns Nothing.
            Dim 注册表节点 As Microsoft.Win32.RegistryKey = 空值
            Select Case 根节点
                Case RegistryHive.ClassesRoot
                    注册表节点 = Registry.ClassesRoot.OpenSubKey(子节点路径)
                Case RegistryHive.PerformanceData
                    注册表节点 = Registry.PerformanceData.OpenSubKey(子节点路径)
                Case RegistryHive.CurrentConfig
                    注册表节点 = Registry.CurrentConfig.OpenSubKey(子节点路径)
                Case RegistryHive.CurrentUser
                    注册表节点 = Registry.CurrentUser.OpenSubKey(子节点路径)
                Case RegistryHive.LocalMachine
                    注册表节点 = Registry.LocalMachine.OpenSubKey(子节点路径)
                Case RegistryHive.Users
                    注册表节点 = Registry.Users.OpenSubKey(子节点路径)
            End Select
            ' A missing subkey makes OpenSubKey return Nothing. A missing value makes GetValue
            ' return Nothing. Either way the caller cannot tell which case happened.
            If 注册表节点 IsNot Nothing Then
                Dim 返回值 = 注册表节点.GetValue(值名称)
                注册表节点.Close()
                Return 返回值
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 在注册表的值写入指定信息 有返回值表示是否创建或写入成功
    ''' </summary>
    ''' <param name="根节点">枚举类型:注册表的根节点路径</param>
    ''' <param name="子节点路径">该注册表的子节点路径 支持多个合并:a子节点路径 & b子节点路径 & 值名称</param>
    ''' <param name="值名称">要创建或者写入的值的名称</param>
    ''' <param name="写入值">要写入的值 格式随意</param>
    ''' <returns></returns>
    <Extension>
    Public Function 写注册表值(根节点 As RegistryHive, 子节点路径 As String, 值名称 As String, 写入值 As Object) As Boolean
        ' OpenSubKey with True opens for writing but never creates the subkey, so a path that does
        ' not exist yields False.
        Try
            Dim 注册表节点 As Microsoft.Win32.RegistryKey = 空值
            Select Case 根节点
                Case RegistryHive.ClassesRoot
                    注册表节点 = Registry.ClassesRoot.OpenSubKey(子节点路径, True)
                Case RegistryHive.PerformanceData
                    注册表节点 = Registry.PerformanceData.OpenSubKey(子节点路径, True)
                Case RegistryHive.CurrentConfig
                    注册表节点 = Registry.CurrentConfig.OpenSubKey(子节点路径, True)
                Case RegistryHive.CurrentUser
                    注册表节点 = Registry.CurrentUser.OpenSubKey(子节点路径, True)
                Case RegistryHive.LocalMachine
                    注册表节点 = Registry.LocalMachine.OpenSubKey(子节点路径, True)
                Case RegistryHive.Users
                    注册表节点 = Registry.Users.OpenSubKey(子节点路径, True)
            End Select
            ' SetValue picks the registry value kind from the runtime type of 写入值. True is
            ' returned only after both the write and the close succeed.
            If 注册表节点 IsNot Nothing Then
                注册表节点.SetValue(值名称, 写入值)
                注册表节点.Close()
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 阻塞控制台
    ''' </summary>
    Public Sub 阻塞控制台()
        ' This loop never ends, so the calling thread stays blocked for the rest of the process.
        Do
            延时(Integer.MaxValue, False)
        Loop
    End Sub

    ''' <summary>
    ''' 字符串简体中文转繁体中文
    ''' </summary>
    ''' <param name="S"></param>
    <Extension>
    Public Function 简体中文转繁体中文(S As String) As String
        ' StrConv does the mapping, and characters that have no traditional form pass through
        ' unchanged.
        Return StrConv(S, VbStrConv.TraditionalChinese)
    End Function

    ''' <summary>
    ''' 字符串繁体中文转简体中文
    ''' </summary>
    ''' <param name="S"></param>
    <Extension>
    Public Function 繁体中文转简体中文(S As String) As String
        Return StrConv(S, VbStrConv.SimplifiedChinese)
    End Function

    ''' <summary>
    ''' 字符串全角符号转半角符号
    ''' </summary>
    ''' <param name="S"></param>
    <Extension>
    Public Function 全角符号转半角符号(S As String) As String
        ' VbStrConv.Narrow maps full-width characters to half-width forms, and VbStrConv.Wide in
        ' the next function does the reverse.
        Return StrConv(S, VbStrConv.Narrow)
    End Function

    ''' <summary>
    ''' 字符串半角符号转全角符号
    ''' </summary>
    ''' <param name="S"></param>
    <Extension>
    Public Function 半角符号转全角符号(S As String) As String
        Return StrConv(S, VbStrConv.Wide)
    End Function

    ''' <summary>
    ''' 从字节数组中提取指定位置指定长度字节
    ''' </summary>
    ''' <param name="Bts"></param>
    ''' <param name="起始位置">从字节组的这个位置起始/从0开始计算</param>
    ''' <param name="长度">准备提取多少长度的字节</param>
    ''' <returns></returns>
    <Extension>
    Public Function 提取(Bts As Byte(), 起始位置 As Long, 长度 As Long) As Byte()
        ' The buffer holds exactly 长度 bytes, so a length of 0 gives an empty array. For example,
        ' start 2 and length 3 on a 10-byte array copies indices 2 to 4.
        Dim NewBts(长度 - 1) As Byte
        ' Array.Copy throws if the start plus the length runs past the end of Bts. No check is
        ' done here first.
        Array.Copy(Bts, 起始位置, NewBts, 0, 长度)
        Return NewBts
    End Function

    ''' <summary>
    ''' 把字节列表转换为十六进制字符串
    ''' </summary>
    ''' <param name="Lt">字节数组</param>
    ''' <param name="分割符">默认以空格分割输出的十六进制字符串</param>
    ''' <returns></returns>
    <Extension>
    Public Function 转16进制字符串(Lt As List(Of Byte), Optional 分割符 As String = " ") As String
        ' The list is turned into an array and handed to the array overload, so both overloads
        ' produce the same format.
        Return 数组(Lt).转16进制字符串(分割符)
    End Function

    ''' <summary>
    ''' 提取XML节点中包围的第一个值，节点名称区分大小写，未考虑属性问题
    ''' 子节点使用此函数提取会有问题，不推荐
    ''' </summary>
    ''' <param name="S">S.Read读出来的字符串</param>
    ''' <param name="节点名称">节点名称不分大小写</param>
    ''' <returns></returns>
    <Extension>
    Public Function XML节点值(S As String, 节点名称 As String) As String
        ' Both conditions are double negatives, so the text must contain "<name" and also some
        ' "</". The value is the text between "<name>" and the first closing tag that follows,
        ' which for nested nodes is the child's.
        If S.不包含($"<{节点名称}", True) = False AndAlso S.不包含($"</", True) = False Then
            Return S.提取中间文本($"<{节点名称}>", $"</", "", False)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' 按顺序提取XML节点中包围的所有值
    ''' </summary>
    ''' <param name="S">S.Read读出来的字符串</param>
    ''' <param name="节点名称">节点名称不分大小写</param>
    ''' <returns></returns>
    <Extension>
    Public Function XML节点所有值(S As String, 节点名称 As String) As String()
        ' On no match this returns Nothing, whereas the single-value version returns an empty
        ' string.
        If S.不包含($"<{节点名称}", True) = False AndAlso S.不包含($"</", True) = False Then
            Return S.提取所有中间文本($"<{节点名称}>", $"</", "", False)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 把一个控件的所有属性导出为Json字符串
    ''' </summary>
    ''' <param name="父控件"></param>
    ''' <param name="字典"></param>
    ''' <param name="[包含子级的子级]"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 导出控件属性到Json(父控件 As Control, 字典 As DORVAZO.DualValueEntryCollection(Of String, String), Optional 包含子级的子级 As Boolean = True) As String
        Dim DC = 字典
        Dim V As New List(Of 控件值)
        父控件.遍历控件(Sub(A As Control)
                            ' Controls without a Tag, or whose Tag is not a dictionary key, are
                            ' skipped, and each recorded entry pairs the control with that key's
                            ' 值.
                            If A.Tag IsNot Nothing AndAlso DC.包含(A.Tag.ToString()) Then
                                V.Add(New 控件值(A, DC(A.Tag.ToString()).值))
                            End If
                        End Sub, 包含子级的子级)
        Return V.Json序列化(True, True)
    End Function

    ''' <summary>
    ''' 把一控件的所有属性从Json字符串导入到控件
    ''' </summary>
    ''' <param name="父控件"></param>
    ''' <param name="Json字符串"></param>
    <Extension>
    Public Sub 导入Json到控件属性(父控件 As Control, Json字符串 As String)
        Try
            ' Each deserialized entry applies itself to the controls under 父控件. Matching depends
            ' on the entries the export produced.
            Json字符串.Json反序列化(Of List(Of 控件值))(False).遍历(Sub(A)
                                                               A.设置控件属性(父控件)
                                                           End Sub)
        Catch ex As Exception
            ' The original exception is wrapped in a plain Exception whose message carries its
            ' full text, including its stack trace.
            Throw New Exception(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' 把一个图像转换为Base64字符串
    ''' </summary>
    ''' <param name="原图"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 转Base64字符串(原图 As Bitmap) As String
        ' A null image gives Nothing instead of an exception, and the Image overload below behaves
        ' the same way.
        If 原图 Is Nothing Then Return Nothing
        Return 原图.转存为字节数组.到Base64字符串
    End Function

    ''' <summary>
    ''' 把一个图像转换为Base64字符串
    ''' </summary>
    ''' <param name="原图"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 转Base64字符串(原图 As Image) As String
        If 原图 Is Nothing Then Return Nothing
        Return 转存为字节数组(原图).到Base64字符串
    End Function

    ''' <summary>
    ''' 把Base64字符串转换为一个图像
    ''' </summary>
    ''' <param name="S"></param>
    ''' <returns></returns>
    <Extension>
    Public Function Base64转图像(S As String) As Bitmap
        If S Is Nothing Then Return Nothing
        ' The MemoryStream is left open on purpose, because GDI+ needs the source stream for the
        ' Bitmap's whole lifetime. Invalid Base64 or non-image bytes throw here.
        Return New Bitmap(New IO.MemoryStream(S.到Base64字节数组))
    End Function

End Module

End Namespace

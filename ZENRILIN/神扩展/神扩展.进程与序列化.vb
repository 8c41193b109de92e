' Helpers for percentage text, single-instance checks, collection removal and summing, path
' completion, and storing objects as bytes or files. Saving runs DS-format serialization, then
' GZip compression, then the AES routine. Loading runs the same steps in reverse order. The byte
' and file variants use the same order, so output from one saving method can be read by the
' matching loading method. Errors are mostly swallowed and turned into default results.
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Web.Script.Serialization
Imports ZENRILIN.数据库
Imports ZENRILIN.ActiveX
Imports ZENRILIN.Crypto
Imports ZENRILIN.数据库.Mysql
Imports ZENRILIN.API.通用API
Imports Forms = System.Windows.Forms
Imports ZENRILIN.API
Imports ZENRILIN.数据库.SqlServer
Imports ZENRILIN.远程通讯
Imports Microsoft.Win32
Imports ZENRILIN.API.Win32Api
Imports System.Reflection

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 计算当前值占最大值的百分比，并按指定的小数位数返回格式化的文本
    ''' </summary>
    ''' <param name="当前值">当前值</param>
    ''' <param name="最大值">最大值</param>
    ''' <param name="保留小数位">要保留的小数位数</param>
    ''' <param name="追加百分比符号">是否在结尾追加百分比符号</param>
    Public Function 百分比(当前值 As Double, 最大值 As Double, Optional 保留小数位 As UInteger = 2UI, Optional 追加百分比符号 As Boolean = True) As String
        Dim 小数位数 As Integer = CInt(保留小数位)
        ' A zero maximum returns a text built from resource format strings instead of dividing.
        ' The decimal part is StrDup of a resource string, repeated once per requested place.
        If 最大值 = 0 Then
            Return String.Format(StringResolver.GetString(7772), If(保留小数位 <> 0, String.Format(StringResolver.GetString(5672), StrDup(小数位数, StringResolver.GetString(2934))), ""), If(追加百分比符号, StringResolver.GetString(7790), ""))
        End If
        ' Rounds to the requested places, e.g. 1/3 with 2 places gives 33.33.
        Dim 百分值 As Double = Math.Round(当前值 / 最大值 * 100, 小数位数)
        Dim 文本 As String = 百分值.ToString()
        If Not 文本.Contains(StringResolver.GetString(516)) Then
            文本 = 文本 & StringResolver.GetString(516)
        End If
        ' The integer digits come from the part before '.' and the fraction digits from the part
        ' after it.
        Dim 分割结果 As String() = 文本.Split({"."c})
        Dim 小数部分 As String = 分割结果(1)
        If String.IsNullOrEmpty(小数部分) Then
            小数部分 = StringResolver.GetString(2934)
        End If
        ' Forces exactly the requested number of fraction digits, e.g. 12.5 with 2 places gives
        ' fraction "5", padded to "50".
        If 小数部分.Length > 小数位数 Then
            小数部分 = 小数部分.Substring(0, 小数位数)
        ElseIf 小数部分.Length < 小数位数 Then
            小数部分 = 小数部分.PadRight(小数位数, "0"c)
        End If
        Dim 整数部分 As String = String.Format(StringResolver.GetString(2770), 分割结果(0))
        If 小数位数 <> 0 Then
            整数部分 = String.Format(StringResolver.GetString(3534), 整数部分, 小数部分)
        End If
        Return String.Format(StringResolver.GetString(2362), 整数部分, If(追加百分比符号, StringResolver.GetString(7790), ""))
    End Function

#Region "进程"

    ''' <summary>
    ''' 当前的进程已经运行，禁止再次运行
    ''' </summary>

    Public Function 已运行了相同实例() As Boolean
        ' Negates the module's first-instance flag, so it returns True when another copy already
        ' holds it.
        Return Not _isFirstInstance
    End Function

    ''' <summary>
    ''' 把指定的进程主窗口置于最顶端
    ''' </summary>
    Public Sub 激活指定进程的主窗口(P As Process)
        Try
            ' A zero handle means the process has no main window, so there is nothing to show.
            ' Exceptions, such as a process that has exited, are swallowed.
            Dim m = P.MainWindowHandle
            If m = New IntPtr(0) Then
                Exit Sub
            End If
            ' 5 is SW_SHOW, which shows the window at its current size and position.
            ShowWindow(m, 5)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 获取本地计算机上关联了相同可执行文件实例的 Process 组件
    ''' </summary>
    Public Function 进程列表() As Process()
        ' Matches by process name only, and the result includes the current process itself.
        Return Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName)
    End Function
#End Region


#Region "扩展"

    ''' <summary>
    ''' 向集合对象添加并返回所添加的对象
    ''' </summary>
    Public Function 添加(Of T)(ByVal 集合对象 As ICollection(Of T), 要添加的项 As T) As T
        集合对象.Add(要添加的项)
        ' Returns the same item so the caller can add and use it in one expression.
        Return 要添加的项
    End Function

    ''' <summary>
    ''' 用于兼容List的Remove方法
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="集合对象">要操作的集合对象</param>
    ''' <param name="移除条件">同Linq语句，返回True表示找到的该项会被移除</param>
    Public Sub 移除(Of T)(集合对象 As ICollection(Of T), ByVal 移除条件 As Func(Of T, Boolean))
        ' Matches are collected first and removed in a second pass, because removing inside For
        ' Each would break the enumeration. Each Remove call drops one equal element, so duplicate
        ' matches are each removed.
        Try
            Dim 搜索结果列表 As New List(Of T)
            For Each item In 集合对象
                If 移除条件(item) Then
                    搜索结果列表.Add(item)
                End If
            Next
            For i As Integer = 0 To 搜索结果列表.Count - 1
                集合对象.Remove(搜索结果列表.Item(i))
            Next
        Catch ex As Exception
            显示代码错误(ex, Reflection.MethodInfo.GetCurrentMethod)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 用于兼容List的Remove方法
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="集合对象">要操作的集合对象</param>
    ''' <param name="移除条件">同Linq语句，返回True表示找到的该项会被移除</param>
    Public Sub 移除(Of T)(ByRef 集合对象 As List(Of T), ByVal 移除条件 As Func(Of T, Boolean))
        ' This List overload is chosen over the ICollection one when a List is passed, with the
        ' same two-pass removal.
        Try
            Dim 搜索结果列表 As New List(Of T)
            For Each item In 集合对象
                If 移除条件(item) Then
                    搜索结果列表.Add(item)
                End If
            Next
            For i As Integer = 0 To 搜索结果列表.Count - 1
                集合对象.Remove(搜索结果列表.Item(i))
            Next
        Catch ex As Exception
            显示代码错误(ex, Reflection.MethodInfo.GetCurrentMethod)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' 通过回调函数中的匿名方法从每个DataRow中提取对应的数据并求和
    ''' </summary>
    ''' <param name="Tb">要进行数据计算的目标Datatable</param>
    ''' <param name="计算方法">用于计算的回调函数，传递DataRow进来返回该DataRow的指定字段的值</param>
    ''' <returns></returns>
    Public Function 求和(ByVal Tb As DataTable, 计算方法 As Func(Of DataRow, Decimal)) As Decimal
        Dim Sum As Decimal
        Try
            ' A null table raises an exception that the outer Try catches, and 0 is returned. An
            ' empty table also gives 0.
            For Each dr As DataRow In Tb.Rows
                ' A row whose callback throws, or whose addition overflows Decimal, is skipped and
                ' adds nothing.
                Try
                    Dim n As Decimal = 计算方法(dr)
                    Sum = Sum + n
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        Return Sum
    End Function

    ''' <summary>
    ''' 判断传入的路径中是否含有完整路径，如果没有路径则补全为当前路径
    ''' </summary>
    Public Function 补全当前路径(文件路径 As String) As String
        Dim 返回值 As String
        ' Paths accepted by this check are returned unchanged. Anything else is treated as
        ' relative to the current directory.
        If 文件名是否合法(文件路径, StringResolver.GetString(1404), True) Then
            返回值 = 文件路径
        Else
            Dim 当前目录 As String = Environment.CurrentDirectory
            If Not 当前目录.EndsWith("\") Then
                当前目录 = 当前目录 & "\"
            End If
            ' Example: current directory "C:\App" and input "data/x.bin" give "C:\App\data\x.bin"
            ' before the cleanup loop.
            Dim 创建的路径 As String = 当前目录 & 文件路径.Replace("/", "\")
            ' Loops because one Replace pass can leave new occurrences of the token.
            While 创建的路径.Contains(StringResolver.GetString(1600))
                创建的路径 = 创建的路径.Replace(StringResolver.GetString(1600), "\")
            End While
            返回值 = 创建的路径
        End If
        Return 返回值
    End Function

#End Region

#Region "Object序列化扩展"

    ''' <summary>
    ''' 将对象进行序列化，压缩，加密并保存至磁盘
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="对象">要保存的对象，该对象需要已标记为可序列化</param>
    ''' <param name="保存路径">保存的目标路径，包括文件名，如果该文件已存在则会覆盖</param>
    ''' <returns>保存成功返回True，失败返回False</returns>
    Public Function 压缩加密并保存到文件(Of T As Class)(对象 As T, 保存路径 As String) As Boolean
        创建文件路径(保存路径, True)
        ' The parent directory is created first so the write can succeed. The result is whatever
        ' 保存到文件 reports.
        Return 保存到文件(AES_加密_Byte数组(GZip压缩_Byte数组(序列化成Bytes数组_DS格式(Of T)(对象))), 保存路径)
    End Function

    ''' <summary>
    ''' 从保存有使用DS格式序列化到磁盘的压缩加密过的文件中读取文件，并进行解压缩和解密，然后序列化为指定的对象<br/>
    ''' 如果反序列化失败，可以选择返回一个新对象或者Null
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="保存路径">包括文件名</param>
    ''' <param name="还原失败时创建新对象">如果还原的对象为Nothing时，是否创建新对象</param>
    Public Function 从文件解压缩并解密文件(Of T As Class)(保存路径 As String,
                                                    Optional 还原失败时创建新对象 As Boolean = False) As T
        ' A missing file, a Nothing result and any exception all lead to the same fallback. The
        ' fallback is either a new T from its public parameterless constructor, or Nothing.
        Dim obj As T
        Try
            If 文件是否存在(保存路径) Then
                ' Runs the save pipeline backwards: read the file bytes, apply the AES routine,
                ' GZip-decompress, then DS-deserialize.
                Dim 还原的对象 As T = 反序列化_DS格式(Of T)(GZip解压缩_Byte数组(AES_加密_Byte数组(File.ReadAllBytes(保存路径))))
                If 还原的对象 IsNot Nothing Then
                    obj = 还原的对象
                Else
                    If 还原失败时创建新对象 Then
                        obj = Activator.CreateInstance(Of T)
                    Else
                        obj = Nothing
                    End If
                End If
            Else
                If 还原失败时创建新对象 Then
                    obj = Activator.CreateInstance(Of T)
                Else
                    obj = Nothing
                End If
            End If
        Catch ex As Exception
            If 还原失败时创建新对象 Then
                obj = Activator.CreateInstance(Of T)
            Else
                obj = Nothing
            End If
        End Try
        Return obj
    End Function

    ''' <summary>
    ''' 将Object对象使用DS的专用格式序列化，然后压缩，然后加密，最后返回ByteArray
    ''' </summary>
    Public Function 压缩加密(Of T As Class)(对象 As T) As Byte()
        ' In-memory form of the save pipeline. Its output is the input 解压缩解密 expects.
        Return AES_加密_Byte数组(GZip压缩_Byte数组(序列化成Bytes数组_DS格式(Of T)(对象)))
    End Function

    ''' <summary>
    ''' 将加密，压缩，序列化过的ByteArray使用DS格式反序列化成Object
    ''' </summary>
    Public Function 解压缩解密(Of T As Class)(数组 As Byte()) As T
        ' Reverses 压缩加密 in the opposite order. Unlike the file loader, it has no fallback, so
        ' exceptions reach the caller.
        Return 反序列化_DS格式(Of T)(GZip解压缩_Byte数组(AES_加密_Byte数组(数组)))
    End Function

    ''' <summary>
    ''' 返回获取的程序集名称
    ''' </summary>
    Public ReadOnly Property 当前程序集名称() As String
        Get
            ' GetExecutingAssembly is the assembly containing this module, which may differ from
            ' the application's entry assembly.
            Return Assembly.GetExecutingAssembly().GetName().Name
        End Get
    End Property

    ''' <summary>
    ''' 返回获取的程序集版本号
    ''' </summary>
    Public ReadOnly Property 当前程序集版本() As String
        Get
            Return Assembly.GetExecutingAssembly.GetName().Version.ToString
        End Get
    End Property

    ''' <summary>
    ''' 返回获取的程序集名称和版本号
    ''' </summary>
    Public ReadOnly Property 当前程序集名称和版本() As String
        Get
            Dim Assembly As Assembly
            Assembly = Reflection.Assembly.GetExecutingAssembly()
            Return "Ver: " & Assembly.GetName().Name & ", " & Assembly.GetName().Version.ToString
        End Get
    End Property

    Public ReadOnly Property 当前鼠标指针坐标() As Point
        Get
            ' The position is in screen coordinates, not relative to any form.
            Return Forms.Control.MousePosition
        End Get
    End Property
#End Region


End Module
End Namespace

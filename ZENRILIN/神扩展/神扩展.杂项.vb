' Members of module 神扩展 that its files (神扩展/) call and no file holds.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>bytes as two hex digits each, joined by 分割符</summary>
    <Extension>
    Public Function ToHexStrings(Bts As Byte(), Optional 分割符 As String = " ") As String
        Return String.Join(分割符, Bts.Select(Function(b) b.ToString("X2")))
    End Function

    <Extension>
    Public Function 到Base64字符串(Bts As Byte()) As String
        Return Convert.ToBase64String(Bts)
    End Function

    ''' <summary>a copy of the table, structure and rows</summary>
    <Extension>
    Public Function 克隆(DT As DataTable) As DataTable
        Return DT.Copy()
    End Function

    ''' <summary>rounded to 小数位 decimals, halves away from zero (四舍五入)</summary>
    <Extension>
    Public Function 取四舍五入值(值 As Decimal, 小数位 As Integer) As Decimal
        Return Math.Round(值, 小数位, MidpointRounding.AwayFromZero)
    End Function

    <Extension>
    Public Function 取四舍五入值(值 As Double, 小数位 As Integer) As Double
        Return Math.Round(值, 小数位, MidpointRounding.AwayFromZero)
    End Function

    <Extension>
    Public Function 取四舍五入值(值 As Single, 小数位 As Integer) As Single
        Return CSng(Math.Round(CDbl(CDec(值)), 小数位, MidpointRounding.AwayFromZero))
    End Function

    <Extension>
    Public Function 取字符串(值 As Decimal) As String
        Return 值.ToString()
    End Function

    <Extension>
    Public Function 取字符串(值 As Double) As String
        Return 值.ToString()
    End Function

    <Extension>
    Public Function 取字符串(值 As Single) As String
        Return 值.ToString()
    End Function

    <Extension>
    Public Function 到Base64字节数组(S As String) As Byte()
        Return Convert.FromBase64String(S)
    End Function

    ''' <summary>the GZip form of the bytes (压缩加密)</summary>
    Public Function GZip压缩_Byte数组(数据 As Byte()) As Byte()
        Using 输出 As New MemoryStream
            Using 压缩 As New GZipStream(输出, CompressionMode.Compress)
                压缩.Write(数据, 0, 数据.Length)
            End Using
            Return 输出.ToArray()
        End Using
    End Function

    Public Function GZip解压缩_Byte数组(数据 As Byte()) As Byte()
        Using 解压 As New GZipStream(New MemoryStream(数据), CompressionMode.Decompress), 输出 As New MemoryStream
            解压.CopyTo(输出)
            Return 输出.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' AES (CTR over a fixed key of this library) of the bytes; the same call turns them back,
    ''' as 解压缩解密 and 从文件解压缩并解密文件 use it.
    ''' </summary>
    Public Function AES_加密_Byte数组(数据 As Byte()) As Byte()
        Using 算法 = Aes.Create()
            算法.Mode = CipherMode.ECB
            算法.Padding = PaddingMode.None
            算法.Key = Global.System.Security.Cryptography.MD5.Create().ComputeHash(Global.System.Text.Encoding.UTF8.GetBytes(GetType(神扩展).FullName))
            Dim 计数 = New Byte(15) {}, 流 = New Byte(15) {}, r(数据.Length - 1) As Byte
            Using 加密器 = 算法.CreateEncryptor()
                For i = 0 To 数据.Length - 1
                    If i Mod 16 = 0 Then
                        BitConverter.GetBytes(CLng(i \ 16)).CopyTo(计数, 0)
                        加密器.TransformBlock(计数, 0, 16, 流, 0)
                    End If
                    r(i) = 数据(i) Xor 流(i Mod 16)
                Next
            End Using
            Return r
        End Using
    End Function

    ''' <summary>reports an error caught in 方法 on the trace output</summary>
    Public Sub 显示代码错误(ex As Exception, 方法 As Reflection.MethodBase)
        Trace.WriteLine($"{方法?.DeclaringType?.Name}.{方法?.Name}: {ex}")
    End Sub

    ''' <summary>whether 文件路径 holds 必含文本 and (检查字符) no character invalid in a path</summary>
    Public Function 文件名是否合法(文件路径 As String, 必含文本 As String, Optional 检查字符 As Boolean = True) As Boolean
        If String.IsNullOrEmpty(文件路径) OrElse Not 文件路径.Contains(必含文本) Then Return False
        Return Not 检查字符 OrElse 文件路径.IndexOfAny(Path.GetInvalidPathChars()) < 0
    End Function

    ''' <summary>creates the folder of 文件路径 (是文件路径) or 文件路径 itself as a folder</summary>
    Public Sub 创建文件路径(文件路径 As String, Optional 是文件路径 As Boolean = True)
        Dim 文件夹 = If(是文件路径, Path.GetDirectoryName(Path.GetFullPath(文件路径)), 文件路径)
        If Not String.IsNullOrEmpty(文件夹) Then Directory.CreateDirectory(文件夹)
    End Sub

    ''' <summary>HKCU\Console\HKEY_CURRENT_USER\Software\Microsoft\应用程序名称\节点名称 (the key 清理注册表 removes)</summary>
    Private Function 程序设置节点(应用程序名称 As String, 节点名称 As String) As String
        Return $"Console\HKEY_CURRENT_USER\Software\Microsoft\{应用程序名称}\{节点名称}"
    End Function

    Public Function 读注册表_HKEY_CURRENT_USER(应用程序名称 As String, 节点名称 As String, 键名称 As String, Optional 不存在时返回 As Object = Nothing) As String
        Using 键 = Registry.CurrentUser.OpenSubKey(程序设置节点(应用程序名称, 节点名称))
            Return CStr(If(键?.GetValue(键名称), 不存在时返回))
        End Using
    End Function

    Public Sub 写注册表_HKEY_CURRENT_USER(应用程序名称 As String, 节点名称 As String, 键名称 As String, 要写入的值 As String)
        Using 键 = Registry.CurrentUser.CreateSubKey(程序设置节点(应用程序名称, 节点名称))
            键.SetValue(键名称, 要写入的值)
        End Using
    End Sub

    ''' <summary>default title of the message boxes (弹出消息, 弹出错误)</summary>
    Friend Const 信息Ⅰ As String = "信息"
    ''' <summary>filter of the file dialogs when no extension is given</summary>
    Friend Const 所有文件 As String = "所有文件|*.*"

    ''' <summary>titles of the file dialogs</summary>
    Friend NotInheritable Class 信息
        Friend Const 保存文件 As String = "保存文件"
    End Class

    ''' <summary>a screenshot of a control (截图)</summary>
    Friend NotInheritable Class Helper
        Friend Shared Function BuildScreenshot(Ct As Control) As Bitmap
            Dim B As New Bitmap(Math.Max(1, Ct.Width), Math.Max(1, Ct.Height))
            Ct.DrawToBitmap(B, New Rectangle(0, 0, B.Width, B.Height))
            Return B
        End Function
    End Class

    ''' <summary>the image format for the extension of 路径 (jpg/jpeg, gif, bmp, tif/tiff, ico, emf, wmf); png otherwise</summary>
    Public Function 获取图像格式(路径 As String) As Imaging.ImageFormat
        Select Case Path.GetExtension(路径).TrimStart("."c).ToLowerInvariant()
            Case "jpg", "jpeg" : Return Imaging.ImageFormat.Jpeg
            Case "gif" : Return Imaging.ImageFormat.Gif
            Case "bmp" : Return Imaging.ImageFormat.Bmp
            Case "tif", "tiff" : Return Imaging.ImageFormat.Tiff
            Case "ico", "icon" : Return Imaging.ImageFormat.Icon
            Case "emf" : Return Imaging.ImageFormat.Emf
            Case "wmf" : Return Imaging.ImageFormat.Wmf
            Case Else : Return Imaging.ImageFormat.Png
        End Select
    End Function

    ''' <summary>a process (not started) for the program and its arguments (启动程序)</summary>
    Public Function 新进程信息(可执行文件路径 As String, Optional 参数 As String = "") As Process
        Return New Process With {.StartInfo = New ProcessStartInfo(可执行文件路径, 参数)}
    End Function

    ''' <summary>
    ''' The enum member equal to Value if one exists, otherwise the member just above it; anything
    ''' at or above the largest member gives the largest (与此最接近的值, descending order).
    ''' </summary>
    Private Function FindNearestEnumValueDescending(ByVal EmType As [Enum], ByVal Value As Integer) As [Enum]
        Dim 值 = [Enum].GetValues(EmType.GetType).Cast(Of Object)().Select(Function(E) Convert.ToInt32(E)).OrderByDescending(Function(V) V).ToList()
        Dim 目标 = 值.First()
        For Each V In 值
            If V >= Value Then 目标 = V Else Exit For
        Next
        Return CType([Enum].Parse(EmType.GetType, 目标.ToString), [Enum])
    End Function

    ' Collection accessors the list-view and text-box code calls through.
    Private Function GetItems(Lv As ListView) As ListView.ListViewItemCollection
        Return Lv.Items
    End Function

    Private Function GetSubItems(Item As ListViewItem) As ListViewItem.ListViewSubItemCollection
        Return Item.SubItems
    End Function

    Private Function GetSubItemAt(SubItems As ListViewItem.ListViewSubItemCollection, Index As Integer) As ListViewItem.ListViewSubItem
        Return SubItems(Index)
    End Function

    Private Sub AddSubItemText(SubItems As ListViewItem.ListViewSubItemCollection, Text As String)
        SubItems.Add(Text)
    End Sub

    Private Sub ClearStrings(L As List(Of String))
        L.Clear()
    End Sub

    Private Function GetStringCount(L As List(Of String)) As Integer
        Return L.Count
    End Function

    Friend Structure RECT
        Public Left, Top, Right, Bottom As Integer
    End Structure

    Friend Declare Function GetConsoleWindow Lib "kernel32" () As IntPtr
    Friend Declare Function GetWindowRect Lib "user32" (hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    Friend Declare Function MoveWindow Lib "user32" (hWnd As IntPtr, X As Integer, Y As Integer, nWidth As Integer, nHeight As Integer, bRepaint As Boolean) As Boolean
    Friend Declare Function ShowWindow Lib "user32" (hWnd As IntPtr, nCmdShow As Integer) As Boolean

    Friend Declare Function FlashWindow Lib "user32" (hWnd As IntPtr, bInvert As Boolean) As Boolean
    Private Declare Unicode Function GetLongPathName Lib "kernel32" Alias "GetLongPathNameW" (lpszShortPath As String, lpszLongPath As Global.System.Text.StringBuilder, cchBuffer As Integer) As Integer
    Private Declare Unicode Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameW" (lpszLongPath As String, lpszShortPath As Global.System.Text.StringBuilder, cchBuffer As Integer) As Integer

    ''' <summary>the long form of a short (8.3) path, via the API (转换为长路径)</summary>
    Private Function 转换短为长(短路径 As String) As String
        Dim sb As New Global.System.Text.StringBuilder(1024)
        Return If(GetLongPathName(短路径, sb, sb.Capacity) > 0, sb.ToString(), 短路径)
    End Function

    ''' <summary>the short (8.3) form of a path, via the API (转换为短路径)</summary>
    Private Function 转换长为短(长路径 As String) As String
        Dim sb As New Global.System.Text.StringBuilder(1024)
        Return If(GetShortPathName(长路径, sb, sb.Capacity) > 0, sb.ToString(), 长路径)
    End Function

    ''' <summary>the first IPv4 address of the list as text; "" if it holds none (本机内网IP)</summary>
    Private Function CstrV(地址 As IPAddress()) As String
        Dim a = 地址.FirstOrDefault(Function(x) x.AddressFamily = Sockets.AddressFamily.InterNetwork)
        Return If(a Is Nothing, "", a.ToString())
    End Function

    ''' <summary>the IPv4 addresses of this machine as text (本机所有内网IP)</summary>
    Private Function 取本机所有IP() As String()
        Return Dns.GetHostAddresses(Environment.MachineName).Where(Function(x) x.AddressFamily = Sockets.AddressFamily.InterNetwork).Select(Function(x) x.ToString()).ToArray()
    End Function

End Module

''' <summary>the system clock (Dt.同步至操作系统)</summary>
Friend NotInheritable Class RTing
    <StructLayout(LayoutKind.Sequential)>
    Private Structure SYSTEMTIME
        Public wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds As Short
    End Structure

    Private Declare Function SetLocalTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME) As Boolean

    ''' <summary>sets the local clock to 时间 (needs the right to change the time)</summary>
    Friend Shared Function SetLocalTime(时间 As Date) As Boolean
        Dim t As New SYSTEMTIME With {.wYear = CShort(时间.Year), .wMonth = CShort(时间.Month), .wDayOfWeek = CShort(时间.DayOfWeek),
            .wDay = CShort(时间.Day), .wHour = CShort(时间.Hour), .wMinute = CShort(时间.Minute), .wSecond = CShort(时间.Second), .wMilliseconds = CShort(时间.Millisecond)}
        Return SetLocalTime(t)
    End Function
End Class
End Namespace

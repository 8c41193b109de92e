' Maps weather description text to bundled bitmaps, and declares enums and a shell-info structure
' used by the image code. The cache is filled on the first lookup; later lookups rank its keys
' against the text and return the image of the best match, or Nothing after showing a hint.
Option Compare Text
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports ZENRILIN.神扩展
Namespace ZENRILIN
Partial Public Class 图形图像
Partial Public Class 天气图
    ''' <summary>
    ''' Keys are matched as substrings of the input, so several synonyms point at one shared
    ''' resource, such as both sandstorm keys using 尘.
    ''' </summary>
    Private Shared Sub InitializeCache()
        _bitmapCache.Add("雨", My.Resources.雨)
        _bitmapCache.Add("雾", My.Resources.雾)
        _bitmapCache.Add("雪", My.Resources.雪)
        _bitmapCache.Add("雷雨", My.Resources.雷雨)
        _bitmapCache.Add("晴", My.Resources.晴)
        _bitmapCache.Add("多云", My.Resources.多云)
        _bitmapCache.Add("雨夹雪", My.Resources.雨夹雪)
        _bitmapCache.Add("雨雪天气", My.Resources.雨夹雪)
        _bitmapCache.Add("冰雹", My.Resources.冰雹)
        _bitmapCache.Add("晴转多云", My.Resources.晴转多云)
        _bitmapCache.Add("多云转阴", My.Resources.多云转阴)
        _bitmapCache.Add("沙尘暴", My.Resources.尘)
        _bitmapCache.Add("强沙尘暴", My.Resources.尘)
        _bitmapCache.Add("霜冻", My.Resources.寒冷)
        _bitmapCache.Add("冰针", My.Resources.冰)
        _bitmapCache.Add("少云", My.Resources.多云)
        _bitmapCache.Add("浮沉", My.Resources.沙)
        _bitmapCache.Add("扬沙", My.Resources.沙)
        _bitmapCache.Add("尘卷风", My.Resources.龙卷风)
        _bitmapCache.Add("冻雨", My.Resources.冰雹)
        _bitmapCache.Add("雾霾", My.Resources.雾)
        _bitmapCache.Add("暴雨", My.Resources.雨)
    End Sub
    Public Shared Function 获取天气图像(天气类型字符串 As String) As Bitmap
        Dim Pattern As String = 天气类型字符串
        ' Loading happens only while the cache is empty, so the first call populates it.
        If _bitmapCache.Count = 0 Then
            InitializeCache()
        End If
        ' The longest key the text contains comes first ("大雨" finds 雨). Option Compare Text makes InStr
        ' case-insensitive.
        Dim 匹配列表 = 神扩展.神扩展.排序(Of KeyValuePair(Of String, Bitmap))(_bitmapCache, Function(x) If(InStr(Pattern, x.Key) > 0, Len(x.Key), 0), 神扩展.神扩展.排序顺序.降序) '关键单边匹配
        ' Keys absent from the text score 0 and can still head the list. For example, "阴" contains
        ' no key, so every score is 0, the top key is not found, and Nothing is returned.
        If 匹配列表.不存在() OrElse 匹配列表.Count = 0 OrElse InStr(Pattern, 匹配列表(0).Key) = 0 Then
            Call 辅助函数.隐藏提示("没有对应的天气图片哦")
            Return Nothing
        End If
        Return 匹配列表(0).Value
    End Function
End Class
Private Structure SHFILEINFO
    Public hIcon As IntPtr '  : 图标的句柄
    Public iIcon As Integer ' : 图标的位置:索引
    Public dwAttributes As Integer ' : 文件本身的属性
    <MarshalAs(UnmanagedType.LPStr)>
    Public szDisplayName As String ' : 图标的显示名称
    <MarshalAs(UnmanagedType.LPStr)>
    Public szTypeName As String ' : 图标的类型名称
End Structure
Public Enum 三角箭头方向
    右
    上
    左
    下
End Enum
Public Enum 处理方式
    暗度作为透明度
    亮度作为透明度
End Enum
Public Enum 染色模式
    覆盖
    填充
    叠加
End Enum
Public Enum 色彩通道
    红
    绿
    蓝
    黄
    粉
    青
End Enum
''' <summary>
''' Flags combine with Or; LargeIcon is 0, so it applies whenever SmallIcon is not set.
''' </summary>
Private Enum SHGFI
    SmallIcon = &H1
    LargeIcon = &H0
    Icon = &H100
    DisplayName = &H200
    Typename = &H400
    SysIconIndex = &H4000
    UseFileAttributes = &H10
End Enum
''' <summary>
''' Values are powers of two so corners can be combined; 0 stands for all corners, not none.
''' </summary>
Public Enum 圆角位置
    所有 = 0
    左上 = 1
    右上 = 2
    右下 = 4
    左下 = 8
End Enum
End Class
End Namespace

' Members of module 神扩展 that 神扩展/神扩展.对象映射.vb calls and no file holds; they use the DORVAZO collections
' and the column editing of 神扩展/神扩展.启用列编辑.vb.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports ZENRILIN.神扩展.DORVAZO

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>writes a diagnostic message to the trace output (the other arguments are not used)</summary>
    Friend Sub 跟踪8(消息 As String, ParamArray 附加 As Object())
        Trace.WriteLine(消息)
    End Sub

    ''' <summary>
    ''' 获取颜色组成: each colour of the image, its channels reduced to 色阶数 + 1 levels, with the
    ''' number of its pixels and their share of all pixels; 进度 (may be Nothing) gets the percent done.
    ''' </summary>
    Public Function 获取颜色组成(源图 As Bitmap, 色阶数 As Integer, 进度 As Action(Of Integer)) As TripleEntryCollection(Of Color, Integer, Single)
        Dim 阶 = Math.Max(1, Math.Min(255, 色阶数))
        Dim 归阶 = Function(v As Integer) CInt(Math.Round(Math.Round(v * 阶 / 255.0) * 255.0 / 阶))
        Dim 计数 As New Dictionary(Of Color, Integer)
        For y = 0 To 源图.Height - 1
            For x = 0 To 源图.Width - 1
                Dim c = 源图.GetPixel(x, y)
                Dim k = Color.FromArgb(c.A, 归阶(c.R), 归阶(c.G), 归阶(c.B))
                计数(k) = If(计数.ContainsKey(k), 计数(k), 0) + 1
            Next
            进度?.Invoke(CInt((y + 1) * 100 / 源图.Height))
        Next
        Dim 总数 = CSng(源图.Width * 源图.Height)
        Dim r As New TripleEntryCollection(Of Color, Integer, Single)
        For Each p In 计数
            r.添加(p.Key, p.Value, p.Value / 总数)
        Next
        Return r
    End Function

    ''' <summary>adds a column headed and named 标题 whose cells hold T, editable in place when 可编辑</summary>
    <Extension>
    Public Function 添加列(Of T)(Lv As ListView, 标题 As String, 可编辑 As Boolean) As ColumnHeader
        Dim 列 = Lv.Columns.Add(标题, 标题)
        列.启用编辑(可编辑, GetType(T), 标题)
        Return 列
    End Function

End Module
End Namespace

' Members of 神扩展 that only CalteVia's files call (CalteVia.信息报告.vb, .串口请求和错误信息.vb) and no file holds.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展

        ''' <summary>
        ''' Whether the last two bytes are the CRC16 (打印机.CRC16_1021计算) of the bytes before
        ''' them, as 追加CRC16校验 appends it.
        ''' </summary>
        <Extension> Public Function CRC16校验(数据 As Byte()) As Boolean
            If 数据 Is Nothing OrElse 数据.Length < 2 Then Return False
            Dim 正文 = 数据.Take(数据.Length - 2).ToArray()
            Return 打印机.CRC16_1021计算(正文).SequenceEqual(数据.Skip(数据.Length - 2))
        End Function

        ''' <summary>
        ''' The text before the first 分隔, or all of it when 分隔 is absent.
        ''' </summary>
        <Extension> Public Function 取前(文本 As String, 分隔 As String) As String
            Dim i = 文本.IndexOf(分隔, StringComparison.Ordinal)
            Return If(i < 0, 文本, 文本.Substring(0, i))
        End Function

        ''' <summary>
        ''' The text after the first 分隔, or "" when 分隔 is absent.
        ''' </summary>
        <Extension> Public Function 取后(文本 As String, 分隔 As String) As String
            Dim i = 文本.IndexOf(分隔, StringComparison.Ordinal)
            Return If(i < 0, "", 文本.Substring(i + 分隔.Length))
        End Function

        ''' <summary>
        ''' A byte count as text in the largest unit it reaches, e.g. 1536 gives "1.5 KB"; steps
        ''' of 1000 instead of 1024 when asked.
        ''' </summary>
        Public Function 转换容量单位(字节数 As Double, Optional 按1000进位 As Boolean = False) As String
            Dim 单位() As String = {"B", "KB", "MB", "GB", "TB", "PB"}
            Dim 进位 As Double = If(按1000进位, 1000, 1024)
            Dim i As Integer = 0
            Do While 字节数 >= 进位 AndAlso i < 单位.Length - 1
                字节数 /= 进位
                i += 1
            Loop
            Return Math.Round(字节数, 2).ToString() & " " & 单位(i)
        End Function

        ''' <summary>
        ''' The bytes GZip-compressed: CalteVia's name of GZip压缩_Byte数组.
        ''' </summary>
        Public Function 压缩Bytes数组(数据 As Byte()) As Byte()
            Return GZip压缩_Byte数组(数据)
        End Function

    End Module
End Namespace

Imports System.Runtime.CompilerServices
Imports SharpCompress.Compressors.LZMA

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' zip7z压缩: LZMA (the 7z method, SharpCompress) in the .lzma layout: 5 property bytes, the
    ''' length of the data (8 bytes, little-endian), then the compressed stream.
    ''' </summary>
    <Extension>
    Public Function zip7z压缩(数据 As Byte()) As Byte()
        Using 输出 As New IO.MemoryStream
            Dim 压缩流 As New LzmaStream(New LzmaEncoderProperties(), False, 输出)
            Dim 属性 = 压缩流.Properties
            压缩流.Write(数据, 0, 数据.Length)
            压缩流.Dispose()
            Dim 结果 As New List(Of Byte)(属性)
            结果.AddRange(BitConverter.GetBytes(CLng(数据.Length)))
            结果.AddRange(输出.ToArray())
            Return 结果.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' zip7z解压缩: the data zip7z压缩 packed.
    ''' </summary>
    <Extension>
    Public Function zip7z解压缩(数据 As Byte()) As Byte()
        Dim 属性(4) As Byte
        Array.Copy(数据, 属性, 5)
        Dim 长度 = BitConverter.ToInt64(数据, 5)
        Using 输入 As New IO.MemoryStream(数据, 13, 数据.Length - 13), 解压流 As New LzmaStream(属性, 输入, 数据.Length - 13, 长度), 输出 As New IO.MemoryStream
            解压流.CopyTo(输出)
            Return 输出.ToArray()
        End Using
    End Function

End Module
End Namespace

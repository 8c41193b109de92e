Imports ZENRILIN.DS.DS神
Imports 微软VB理论
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    ''' <summary>
    '''     提取指定字符串尾部的指定字符串之后的所有字符，如果未找到指定字符串，则直接返回空文本
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="字符"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 提取尾部指定字符串之后(ByVal S As String, ByVal 字符 As String) As String
        ' LastIndexOf(String) is culture-sensitive. For "a.b.c" and ".", b is 3 and the cut starts
        ' at 4, just past the marker.
        Dim b = S.LastIndexOf(字符)
        ' A missing marker gives an empty string rather than the whole input.
        If b = -1 Then Return ""
        Return S.截取(b + 字符.Length)
    End Function

    ''' <summary>
    '''     提取指定字符串尾部的指定字符串之前的所有字符，如果未找到指定字符串，则直接返回空文本
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="字符"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 提取尾部指定字符串之前(ByVal S As String, ByVal 字符 As String) As String
        ' The cut length equals b, so the marker and everything after it are excluded; for "a.b.c"
        ' and "." that length is 3.
        Dim b = S.LastIndexOf(字符)
        If b = -1 Then Return ""
        Return S.截取(0, b)
    End Function

    ''' <summary>
    '''     提取指定字符串之后的一个字符串，从S的起始位置搜寻指定的字符串，找到开始位置后，再把后面的字符串提取出来，不包含指定字符串自身
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="字符串"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 提取指定字符串之后(ByVal S As String, ByVal 字符串 As String) As String
        ' First occurrence, unlike the 尾部 variants which use the last; an empty marker matches at
        ' 0, so the cut starts at 0.
        Dim l = S.IndexOf(字符串)
        If l = -1 Then Return ""
        Return S.截取(l + 字符串.Length)
    End Function

    ''' <summary>
    '''     提取指定字符串之前的一个字符串，从S的起始位置搜寻指定的字符串，找到开始位置后，再把之前的字符串提取出来，不包含指定字符串自身
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="字符串"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 提取指定字符串之前(ByVal S As String, ByVal 字符串 As String) As String
        ' A missing marker gives an empty string; a Nothing S raises NullReferenceException at
        ' IndexOf.
        Dim l = S.IndexOf(字符串)
        If l = -1 Then Return ""
        Return S.截取(0, l)
    End Function

    ''' <summary>
    '''     提取指定字符串之前的一个字符串，从S的起始位置搜寻指定的字符串，找到开始位置后，再把之前的字符串提取出来，不包含指定字符串自身
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="字符串"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 提取指定字符串之前(ByVal S As String, ByVal 字符串 As String, ByVal 长度 As Integer) As String
        Dim l = S.IndexOf(字符串)
        If l = -1 Then Return ""
        ' s1 is the text before the first marker.
        Dim s1 = S.截取(0, l)

        ' The cut starts 长度 characters before the end of s1: s1 of length 10 with 长度 3 starts at
        ' 7, keeping the last 3 characters before the marker.
        Return s1.截取(s1.Length - 长度)
    End Function

    ''' <summary>
    '''     提取指定字符串之后的一个字符串，从S的起始位置搜寻指定的字符串，找到开始位置后，再把后面的字符串提取出来，不包含指定字符串自身
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="字符串"></param>
    ''' <param name="长度"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 提取指定字符串之后(ByVal S As String, ByVal 字符串 As String, ByVal 长度 As UInteger) As String
        Dim l = S.IndexOf(字符串)
        If l = -1 Then Return ""
        ' The cut begins right after the first marker; for "key=value" and "=" with 长度 3 it starts
        ' at 4 with length 3.
        Return S.截取(l + 字符串.Length, CInt(长度))
    End Function

    ''' <summary>
    '''     移除字符串开头指定数量的字符
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="移除字符数量"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 移除前几位(ByVal S As String, ByVal 移除字符数量 As Integer) As String
        Return S.截取(移除字符数量)
    End Function

    <Extension()>
    Public Function 移除后几位(ByVal S As String, ByVal 移除字符数量 As Integer) As String
        '获取字符串的长度，然后取指定开始长度
        Return S.截取(0, S.Length - 移除字符数量)
    End Function

    ''' <summary>
    '''     移除Bts中起始位置到起始位置加上移除长度的所有字节，并重新返回一个新数组
    ''' </summary>
    ''' <param name="Bts"></param>
    ''' <param name="起始位"></param>
    ''' <param name="移除长度"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 移除(ByVal Bts As Byte(), ByVal 起始位 As UShort, ByVal 移除长度 As UShort) As Byte()
        ' Both guards return Nothing instead of throwing. A 移除长度 equal to the whole length is
        ' refused, so the result always keeps at least one byte.
        If 起始位 >= Bts.Length Then Return Nothing
        If 移除长度 >= Bts.Length Then Return Nothing

        ' UShort minus the Integer literal gives Integer, so 起始位 0 makes old -1 and the first loop
        ' copies nothing.
        Dim old = 起始位 - 1

        ' A range running past the end gives Nothing. For 6 bytes, 起始位 2 and 移除长度 3, bytes 0–1 and
        ' 5 remain, 3 bytes in all.
        If 起始位 + 移除长度 <= Bts.Length Then
            Dim r As New List(Of Byte)
            For i As Integer = 0 To old
                r.Add(Bts(i))
            Next

            For i As Integer = 起始位 + 移除长度 To Bts.Length - 1
                r.Add(Bts(i))
            Next

            Return r.ToArray
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    '''     指定字节数组前2个字节，返回一个Int16类型
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 转Int16(ByVal x As Byte()) As Int16
        ' BitConverter reads in the machine's byte order, without the reversal 转Bytes applies. It
        ' throws when fewer than 2 bytes are present, and bytes past the first 2 are ignored.
        Return BitConverter.ToInt16(x, 0)
    End Function

    ''' <summary>
    '''     指定字节数组前4个字节，返回一个Int32类型
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 转Int32(ByVal x As Byte()) As Int32
        ' Same rules as 转Int16, over the first 4 bytes.
        Return BitConverter.ToInt32(x, 0)
    End Function

    ''' <summary>
    '''     将指定字节数组的前8个字节，转化为一个Int64类型
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 转Int64(ByVal x As Byte()) As Int64
        ' Same rules as 转Int16, over the first 8 bytes.
        Return BitConverter.ToInt64(x, 0)
    End Function

    ''' <summary>
    '''     将指定字节数组的前4个字节转化为一个 Single类型
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 转Single(ByVal x As Byte()) As Single
        ' Same rules as 转Int16, over the first 4 bytes read as IEEE 754.
        Return BitConverter.ToSingle(x, 0)
    End Function

    ''' <summary>
    '''     将指定字节数组的前2个字节转化为一个UInt16类型
    ''' </summary>
    ''' <param name="x"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 转UInt16(ByVal x As Byte()) As UInt16
        ' Same rules as 转Int16, over the first 2 bytes.
        Return BitConverter.ToUInt16(x, 0)
    End Function

    <Extension()>
    Public Function 转UInt32(ByVal x As Byte()) As UInt32
        Return BitConverter.ToUInt32(x, 0)
    End Function

    <Extension()>
    Public Function 转UInt64(ByVal x As Byte()) As UInt64
        Return BitConverter.ToUInt64(x, 0)
    End Function

    <Extension()>
    Public Function 转Bytes(ByVal N As Int32) As Byte()
        ' Bytes are reversed from the machine order; on a little-endian host 1 becomes {0, 0, 0,
        ' 1}, most significant byte first.
        Dim s = BitConverter.GetBytes(N)
        Array.Reverse(s)
        Return s
    End Function

    <Extension()>
    Public Function 转16进制字符串(ByVal X As Byte) As String
        Dim v As Int16
        Select Case X
            Case Else
                v = Convert.ToInt16(X)
        End Select

        Return v.ToString("X2")
    End Function

    <Extension()>
    Public Function 转Bytes(ByVal N As Int64) As Byte()
        ' Same reversal over 8 bytes.
        Dim s = BitConverter.GetBytes(N)
        Array.Reverse(s)
        Return s
    End Function

    <Extension()>
    Public Function 转Bytes(ByVal N As Int16) As Byte()
        Dim s = BitConverter.GetBytes(N)
        Array.Reverse(s)
        Return s
    End Function

    <Extension()>
    Public Function 转Bytes(ByVal N As Single) As Byte()
        ' The reversal applies to the IEEE 754 bytes, so on a little-endian host the byte holding
        ' the sign and exponent comes first.
        Dim s = BitConverter.GetBytes(N)
        Array.Reverse(s)
        Return s
    End Function

    <Extension()>
    Public Function 转Bytes(ByVal N As UInt16) As Byte()
        Dim s = BitConverter.GetBytes(N)
        Array.Reverse(s)
        Return s
    End Function

    <Extension()>
    Public Function 转Bytes(ByVal N As UInt32) As Byte()
        Dim s = BitConverter.GetBytes(N)
        Array.Reverse(s)
        Return s
    End Function

    <Extension()>
    Public Function 转Bytes(ByVal N As UInt64) As Byte()
        Dim s = BitConverter.GetBytes(N)
        Array.Reverse(s)
        Return s
    End Function

    <Extension()>
    Public Function 转Bytes(ByVal N As Double) As Byte()
        Dim s = BitConverter.GetBytes(N)
        Array.Reverse(s)
        Return s
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As Int16, ByVal y As Int16) As Boolean
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As Int32, ByVal y As Int32) As Boolean
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As Int64, ByVal y As Int64) As Boolean
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As UInt16, ByVal y As UInt16) As Boolean
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As UInt32, ByVal y As UInt32) As Boolean
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As UInt64, ByVal y As UInt64) As Boolean
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As Byte, ByVal y As Byte) As Boolean
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As Single, ByVal y As Single) As Boolean
        ' NaN on either side makes the result False.
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As Decimal, ByVal y As Decimal) As Boolean
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于 y,将返回 x>y 的返回结果，相当于 x > y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于(ByVal x As Double, ByVal y As Double) As Boolean
        ' NaN on either side makes the result False.
        Return x > y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于或等于 y,将返回 x >= y 的返回结果，相当于 x >= y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于或等于(ByVal x As Int16, ByVal y As Int16) As Boolean
        Return x >= y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于或等于 y,将返回 x >= y 的返回结果，相当于 x >= y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于或等于(ByVal x As Int32, ByVal y As Int32) As Boolean
        Return x >= y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于或等于 y,将返回 x >= y 的返回结果，相当于 x >= y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于或等于(ByVal x As Int64, ByVal y As Int64) As Boolean
        Return x >= y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于或等于 y,将返回 x >= y 的返回结果，相当于 x >= y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于或等于(ByVal x As UInt16, ByVal y As UInt16) As Boolean
        Return x >= y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于或等于 y,将返回 x >= y 的返回结果，相当于 x >= y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于或等于(ByVal x As UInt32, ByVal y As UInt32) As Boolean
        Return x >= y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于或等于 y,将返回 x >= y 的返回结果，相当于 x >= y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于或等于(ByVal x As UInt64, ByVal y As UInt64) As Boolean
        Return x >= y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于或等于 y,将返回 x >= y 的返回结果，相当于 x >= y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于或等于(ByVal x As Byte, ByVal y As Byte) As Boolean
        Return x >= y
    End Function

    ''' <summary>
    '''     chsart.eg:使用方法神扩展 x 大于或等于 y,将返回 x >= y 的返回结果，相当于 x >= y
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 大于或等于(ByVal x As Single, ByVal y As Single) As Boolean
        ' NaN on either side makes the result False, even when both are NaN.
        Return x >= y
    End Function
End Module
End Namespace

Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
#Region "神级函数"

    ''' <summary>
    ''' 延时指定的时间,但在阻塞模式下,程序将出现假死
    ''' </summary>
    ''' <param name="毫秒数">1秒 = 1000毫秒</param>
    ''' <param name="非阻塞模式">非阻塞模式下,可以在延时过程中操作控件</param>
    Public Sub 延时(毫秒数 As Integer, Optional 非阻塞模式 As Boolean = False)
        Dim B As Boolean = True
        Dim T1, T2 As Date
        If 非阻塞模式 = B Then
            T2 = Now '得到起始时间
            Do
                T1 = Now '当前时间
                ' Both times are turned into milliseconds and the absolute gap is compared with
                ' 毫秒数, so a start at 1000 ms and a current time of 1250 ms gives 250 elapsed;
                ' because of Abs, a clock moved backwards still counts as elapsed time.
                If CLng(Math.Abs(T1.Ticks / TimeSpan.TicksPerMillisecond - T2.Ticks / TimeSpan.TicksPerMillisecond)) >= 毫秒数 Then Exit Do '通过起始时间减去当前时间，从而得到间隔时间
                ' DoEvents runs the pending window messages on each pass, so controls stay usable
                ' and event handlers may run, and even re-enter, during the wait.
                Application.DoEvents()
            Loop
        Else
            Threading.Thread.Sleep(毫秒数)
        End If
    End Sub

    ''' <summary>
    ''' 延时指定的时间(阻塞模式)
    ''' </summary>
    ''' <param name="毫秒数"></param>
    Public Sub 等待(毫秒数 As Integer)
        ' Thread.Sleep treats -1 as an infinite wait and throws ArgumentOutOfRangeException for
        ' other negative values.
        Threading.Thread.Sleep(毫秒数)
    End Sub

    ''' <summary>
    ''' 提取字符串中指定的行数据.行号从0开始,不处理空行.
    ''' </summary>
    ''' <param name="S">不含回车符的文本,否则整个文本将被视为一行. 注:行号为0表示取第一行</param>
    ''' <param name="要取的行号">从0开始计算</param>
    ''' <returns>被提取行的文本. 处理文本末尾的回车符</returns>
    Public Function 提取指定行(S As String, 要取的行号 As Integer) As String
        ' When this check fails, S comes back unchanged and the line number is ignored.
        If S.包含(vbCrLf) = False Then Return S

        ' Removing every LF leaves CR as the only line break, so a CR LF pair becomes a single CR.
        Dim E As String = S.Replace(vbLf, "")
        If E.EndsWith(vbCrLf) Then E = E.Substring(0, E.Length - 2)
        ' Empty lines count as entries, so "a" CR LF CR LF "b" gives an empty string for index 1.
        ' An index past the last line throws IndexOutOfRangeException.
        Return E.Split(ControlChars.Cr)(要取的行号)
    End Function

    ''' <summary>
    ''' 提取指定行号的文本
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="要取的行号"></param>
    ''' <returns></returns>
    Public Function 提取指定行(S As String, 要取的行号() As Integer) As String
        If S.包含(vbCrLf) = False Then Return S

        Dim E As String = S.Replace(vbLf, "")
        If E.EndsWith(vbCrLf) Then E = E.Substring(0, E.Length - 2)
        Dim L As New List(Of String)
        Dim T = E.Split(ControlChars.Cr)
        Dim 最大长度 As Integer = (要取的行号.Length) - 1

        ' Lines are taken in the order of the index array, and a repeated index repeats its line,
        ' so indices {2, 0} on lines a, b, c give "c" CR LF "a".
        For I As Integer = 0 To 最大长度
            L.Add(T(要取的行号(I)))
        Next

        Return Join(L.ToArray, vbCrLf)
    End Function

    ''' <summary>
    ''' 移除指定行(要移除的行号从0开始)
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="要移除的行号"></param>
    ''' <returns></returns>
    Public Function 移除指定行(S As String, 要移除的行号 As Integer) As String
        If S.包含(vbCrLf) = False Then Return S

        Dim E As String = S.Replace(vbLf, "")
        If E.EndsWith(vbCrLf) Then E = E.Substring(0, E.Length - 2)
        Dim L As New List(Of String)
        Dim T = E.Split(ControlChars.Cr)
        Dim 最大长度 As Integer = (T.Length) - 1

        ' Every line except the given index is copied, so an index past the end removes nothing
        ' and the text is only rejoined with CR LF.
        For J As Integer = 0 To 最大长度
            If J = 要移除的行号 Then Continue For
            L.Add(T(J))
        Next

        Return Join(L.ToArray, vbCrLf)
    End Function

    ''' <summary>
    ''' 移除指定行号的文本(要移除的行号从0开始,重复的要移除的行将被自动略过)
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="要移除的行号"></param>
    ''' <returns></returns>
    Public Function 移除指定行(S As String, 要移除的行号() As Integer) As String
        If S.包含(vbCrLf) = False Then Return S

        Dim E As String = S.Replace(vbLf, "")
        If E.EndsWith(vbCrLf) Then E = E.Substring(0, E.Length - 2)
        Dim L As New List(Of String)
        Dim T = E.Split(ControlChars.Cr)
        Dim 最大长度 As Integer = (T.Length) - 1

        For J As Integer = 0 To 最大长度
            ' A repeated index or one past the last line changes nothing, because each line is
            ' tested once against the whole array.
            If 要移除的行号.Contains(J) Then Continue For '因为是删除一些,而保留其他的,所以肯定是过滤法,将要移除的行直接再循环中剔除,实现删除功能
            L.Add(T(J))
        Next

        Return Join(L.ToArray, vbCrLf)
    End Function

    ''' <summary>
    ''' DS密法加密,特点是传输过程中不会乱码
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    Public Function DS密法加密(S As String, Key As String) As String
        Dim T As String
        T = S
        ' Text shorter than 5 characters gets the marker in front, so "abc" is encrypted as
        ' "#DS15#abc". DS密法解密 drops the marker again.
        If T.Length < 5 Then T = "#DS15#" & T
        Return _cipher.加密(T, Key)
    End Function

    ''' <summary>
    ''' DS密法解密
    ''' </summary>
    ''' <param name="S"></param>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    Public Function DS密法解密(S As String, Key As String) As String
        Dim T As String
        T = _cipher.解密(S, Key)
        ' The 6 removed characters match the length of the marker added before encryption.
        If T.包含("#DS15#") Then T = T.移除前几位(6)
        Return T
    End Function

    Public Function MD5(S As String, Optional 转换格式 As 文件.MD5格式 = 文件.MD5格式.小写32位) As String
        ' The result format defaults to 32 lowercase characters, and the work is done by 文件.MD5.
        Return 文件.MD5(S, 转换格式)
    End Function

    Public Function MD5(Bytes As Byte(), Optional 转换格式 As 文件.MD5格式 = 文件.MD5格式.小写32位) As String
        Return 文件.MD5(Bytes, 转换格式)
    End Function

    Public Function DES对称加密(源始字符串 As String, 密钥 As String, 初始向量 As String) As String
        Dim Tdsp As New DESCryptoServiceProvider '声明DES类,用于实施DES对称加密
        Dim RetStream As MemoryStream            '加密后的返回流
        Dim Byts As Byte() = Encoding.Unicode.GetBytes(源始字符串)

        With Tdsp
            ' DES needs an 8-byte key and IV, so each string must encode to exactly 8 UTF-8 bytes,
            ' or the assignment throws CryptographicException.
            .Key = Encoding.UTF8.GetBytes(密钥)                     '将密钥以UTF-8编码化后赋值到对称加密的密钥中
            .IV = Encoding.UTF8.GetBytes(初始向量)                  '将向量以UTF-8编码化后赋值到对称加密的向量中
            RetStream = New MemoryStream                     '创建一个内存流，用于流操作
            Dim CRStream As New CryptoStream(RetStream, Tdsp.CreateEncryptor(), CryptoStreamMode.Write) '创建一个加密流，通过把内存流等传入
            ' StreamWriter writes UTF-8 by default, and DES对称解密 reads the text back as UTF-8.
            Dim SWriter As New StreamWriter(CRStream)        '创建一个写入器用于写入数据
            SWriter.Write(源始字符串)                                    '将数据流写入
            SWriter.Flush()
            ' The writer is flushed first, and then FlushFinalBlock pads and writes the last
            ' 8-byte block. Without that step the tail of the ciphertext would be missing.
            CRStream.FlushFinalBlock()
            RetStream.Flush()
            ' With the default padding, "abc" gives 3 bytes padded to 8, and those 8 bytes become
            ' 12 Base64 characters.
            Return Convert.ToBase64String(RetStream.ToArray, 0, CInt(RetStream.Length))      '返回内容字符串
        End With
    End Function

    Public Function DES对称解密(源始字符串 As String, 密钥 As String, 初始向量 As String) As String
        Dim Dsp As New DESCryptoServiceProvider With {.Key = Encoding.UTF8.GetBytes(密钥), .IV = Encoding.UTF8.GetBytes(初始向量)} '声明DES类，用于实施DES解密,并设置密钥和向量
        ' Input that is not valid Base64 throws FormatException here.
        Dim Byts As Byte() = Convert.FromBase64String(源始字符串)           '声明数组
        Dim SteamRet As CryptoStream            '通过DES解密后的流
        Dim MemoStemm As MemoryStream           '源始流，这个流是被解密的内容
        MemoStemm = New MemoryStream(Byts)          '分配到加密流
        SteamRet = New CryptoStream(MemoStemm, Dsp.CreateDecryptor(), CryptoStreamMode.Read) '读取流资料，这个流是正确读取的内容
        Return (New StreamReader(SteamRet)).ReadToEnd()
    End Function

    ''' <summary>
    ''' 移除字符串头尾的空格
    ''' </summary>
    Public Function 移除头尾空格(S As String) As String
        Return S.Trim
    End Function

    ''' <summary>
    ''' 将连续的多个空格替换为一个空格
    ''' </summary>
    Public Function 替换连续空格为一个空格(S As String) As String
        Dim T As String = S
        Do While T.包含("  ")
            ' Each pass turns pairs into one space, so a run of 5 spaces becomes 3, then 2, then
            ' 1. Tabs are left as they are.
            T = T.Replace("  ", " ")
        Loop
        Return T
    End Function

    Public Function 移除头部空格(S As String) As String
        ' With no argument, TrimStart removes all leading whitespace, not just spaces.
        Return S.TrimStart()
    End Function

    Public Function 移除尾部空格(S As String) As String
        Return S.TrimEnd()
    End Function

    Public Function 移除头尾指定字符(S As String, 要移除的字符 As Char) As String
        ' Only this character is removed, as many times as it repeats, so "xxaxx" with 'x' gives
        ' "a".
        Return S.Trim(要移除的字符)
    End Function

    Public Function 移除头部指定字符(S As String, 要移除的字符 As Char) As String
        Return S.TrimStart(要移除的字符)
    End Function

    Public Function 移除尾部指定字符(S As String, 要移除的字符 As Char) As String
        Return S.TrimEnd(要移除的字符)
    End Function

    Public Function 移除头尾指定字符(S As String, 要移除的字符 As Char()) As String
        ' Any character in the array is trimmed, and an empty array trims whitespace instead.
        Return S.Trim(要移除的字符)
    End Function

    Public Function 移除头部指定字符(S As String, 要移除的字符 As Char()) As String
        Return S.TrimStart(要移除的字符)
    End Function

    Public Function 移除尾部指定字符(S As String, 要移除的字符 As Char()) As String
        Return S.TrimEnd(要移除的字符)
    End Function
#End Region
End Module
End Namespace

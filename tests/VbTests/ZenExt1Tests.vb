Imports System.Net
Imports Microsoft.Win32
Imports ZENRILIN.神扩展

''' <summary>ZENRILIN 神扩展 part 1 jobs: strings (J23), date text (J25), crypto and checksums (J26), download (J27), registry (J28).</summary>
Public Class ZenExt1Tests
    ''' <summary>J23: the text between two markers, every such text, and a Name=Value lookup.</summary>
    <Fact>
    Public Sub ExtractsTextBetweenMarkers()
        Assert.Equal("x", "a[x]b".提取中间文本("[", "]"))
        Assert.Equal({"1", "2"}, "[1][2]".提取所有中间文本("[", "]"))
        Assert.Equal("v", {"a=1", "k=v"}.提取值("k"))
        Assert.Equal("", "abc".提取中间文本("[", "]"))
    End Sub

    ''' <summary>J23: the text between the [Key] and [/Key] tags, without what follows the closing tag.</summary>
    <Fact>
    Public Sub TagValueEndsAtClosingTag()
        Assert.Equal("v", "x[k]v[/k]yz".提取值("k"))
    End Sub

    ''' <summary>J23: the value of an XML node, and every value of that node, without the tag's ">".</summary>
    <Fact>
    Public Sub XmlNodeValuesLeaveTheTag()
        Assert.Equal("5", "<a>5</a>".XML节点值("a"))
        Assert.Equal({"5", "6"}, "<r><a>5</a><a>6</a></r>".XML节点所有值("a"))
    End Sub

    ''' <summary>J23: each CRLF-separated line is visited on its own, blank lines left out when asked.</summary>
    <Fact>
    Public Sub EveryLineIsVisitedOnItsOwn()
        Dim lines As New List(Of String)
        遍历所有行("a" & vbCrLf & vbCrLf & "b", Sub(x) lines.Add(x), True)
        Assert.Equal({"a", "b"}, lines.ToArray())
    End Sub

    ''' <summary>J23: the ordered 包含 finds all items in their order, also when they fill the whole text.</summary>
    <Fact>
    Public Sub OrderedContainsKeepsTheOrder()
        Assert.True("ab".包含({"a", "b"}))
        Assert.False("abc".包含({"c", "a"}))
    End Sub

    ''' <summary>从键名称取值: the text value of a key in a flat JSON text, the last one too, without quotes or brace.</summary>
    <Fact>
    Public Sub JsonKeyValueIsFound()
        Assert.Equal("x", "{""a"":""x"",""b"":""y""}".从键名称取值("a"))
        Assert.Equal("y", "{""a"":""x"",""b"":""y""}".从键名称取值("b"))
    End Sub

    Public Class Flag
        Public 启用 As Boolean
    End Class

    ''' <summary>创建对象: a Boolean field takes "1" from a text column as True.</summary>
    <Fact>
    Public Sub RowTextOneFillsBooleanField()
        Dim dt As New DataTable()
        dt.Columns.Add("启用", GetType(String))
        dt.Rows.Add("1")
        Assert.True(dt.Rows(0).创建对象(Of Flag)().启用)
    End Sub

    ''' <summary>J25: 24-hour text pads every part; 12-hour text shifts the hour and pads nothing; "年" always pads.</summary>
    <Fact>
    Public Sub DateTextPadsOnlyIn24HourMode()
        Dim d As New Date(2024, 3, 5, 14, 7, 9, 7)
        Assert.Equal("2024-03-05 14:07:09.007", d.年月日时分秒(包含毫秒部分:=True))
        Assert.Equal("2024-3-5 2:7:9", d.年月日时分秒(使用24小时制:=False))
        Assert.Equal("2024年03月05日", d.年月日("年", False))
    End Sub

    ''' <summary>J26: DES round trip, CRC16 (0x1021) appended high byte first, and the compressed encrypted form round trip.</summary>
    <Fact>
    Public Sub CryptoAndChecksumsRoundTrip()
        Assert.Equal("abc", DES对称解密(DES对称加密("abc", "12345678", "12345678"), "12345678", "12345678"))
        Assert.Equal(New Byte() {1, 2, 3, &H61, &H31}, 追加CRC16校验(New Byte() {1, 2, 3}))
        Dim data As Byte() = {1, 2, 3, 4}
        Dim sealed = 压缩加密(Of Byte())(data)
        Assert.NotEqual(&H1F, CInt(sealed(0)))
        Assert.Equal(data, 解压缩解密(Of Byte())(sealed))
    End Sub

    ''' <summary>J26: the hex-text forms append the check value the byte forms append, after a space unless told not to.</summary>
    <Fact>
    Public Sub ChecksumTextFormsAppendCheckValue()
        Assert.Equal("01 02 03 61 31", 追加CRC16校验("01 02 03"))
        Assert.Equal("01 02 03 31 61", 追加CRC16_1021校验("01 02 03", True, True))
        Assert.Equal("01 02 0378", 追加CRC8校验("01 02 03", False))
    End Sub

    ''' <summary>J26: DS密法 text is not the plain text and reads back with its key, short texts too (their mark is removed).</summary>
    <Fact>
    Public Sub DsCipherReadsBackWithItsKey()
        Dim s = DS密法加密("hello world", "k1")
        Assert.NotEqual("hello world", s)
        Assert.Equal("hello world", DS密法解密(s, "k1"))
        Assert.Equal("ab", DS密法解密(DS密法加密("ab", "k1"), "k1"))
    End Sub

    ''' <summary>J27: the download extension sends the parameters as the query of the address.</summary>
    <Fact>
    Public Sub DownloadSendsParametersAsQuery()
        Dim port = New Random().Next(20000, 40000)
        Using server As New HttpListener
            server.Prefixes.Add($"http://127.0.0.1:{port}/")
            server.Start()
            Dim reply = Threading.Tasks.Task.Run(Sub()
                                                     Dim c = server.GetContext()
                                                     Dim b = Text.Encoding.UTF8.GetBytes(c.Request.Url.Query)
                                                     c.Response.OutputStream.Write(b, 0, b.Length)
                                                     c.Response.Close()
                                                 End Sub)
            Assert.Equal("?a=1&b=x+y", $"http://127.0.0.1:{port}/q".从网址下载字符串(New 请求参数("a", "1"), New 请求参数("b", "x y")))
            reply.Wait(5000)
        End Using
    End Sub

    ''' <summary>J28: a value written under an existing key reads back; a missing key is not created.</summary>
    <Fact>
    Public Sub RegistryValueRoundTrip()
        Registry.CurrentUser.CreateSubKey("Software\ZenExt1Test").Close()
        Try
            Assert.True(写注册表值(RegistryHive.CurrentUser, "Software\ZenExt1Test", "v", 1))
            Assert.Equal(1, CInt(读注册表值(RegistryHive.CurrentUser, "Software\ZenExt1Test", "v")))
            Assert.False(写注册表值(RegistryHive.CurrentUser, "Software\ZenExt1Test\Missing", "v", 1))
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Software\ZenExt1Test")
        End Try
    End Sub
End Class

Imports ZENRILIN

''' <summary>ZENRILIN jobs of the remaining files: amount in words, dynamic compilation, object monitor.</summary>
Public Class ZenRestTests
    ''' <summary>J3: 角 and 分 follow the first and second decimal digit; a zero 角 digit is left out.</summary>
    <Fact>
    Public Sub AmountInWordsPutsJiaoAndFenOnTheirDigits()
        Assert.Equal("壹仟贰佰叁拾肆圆伍角陆分", 解析转换.金额转换.数字金额转人民币大写(1234.56D))
        Assert.Equal("壹佰零伍圆柒分", 解析转换.金额转换.数字金额转人民币大写(105.07D))
    End Sub

    ''' <summary>J8: C# source compiles to the given file through CodeDom; bad source gives False and one error entry.</summary>
    <Fact>
    Public Sub DynamicCompileWritesAssemblyAndReportsErrors()
        Dim c As New 反射.动态编译 With {.当前代码语言 = 反射.动态编译.代码语言.CSharp}
        Dim p = IO.Path.Combine(IO.Path.GetTempPath(), "zen_rest_" & Guid.NewGuid().ToString("N") & ".dll")
        c.编译到文件("public class A{}", p)
        Assert.True(IO.File.Exists(p))
        Assert.Empty(c.错误信息)
        Assert.False(c.编译到文件("public class A{", p))
        Assert.NotEmpty(c.错误信息)
    End Sub

    ''' <summary>J15: an edition name converts to its preset, whose code and name read the fields the preset fills.</summary>
    <Fact>
    Public Sub EditionNameConvertsToPreset()
        Dim v As 语言和版本.次版本 = "零售版"
        Assert.Equal("Retail", v.标识)
        Assert.Equal("Retail(零售版)", v.ToString())
    End Sub

    ''' <summary>J14: the OEM maker is written to and read from HKLM\...\services\OEMINFO (Mono keeps the hive in files).</summary>
    <Fact>
    Public Sub OemMakerGoesToRegistry()
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\services\OEMINFO").Close()
        系统信息.OEM信息.制造商 = "TestCo"
        Using k = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\services\OEMINFO")
            Assert.Equal("TestCo", k.GetValue("制造商"))
        End Using
        Assert.Equal("TestCo", 系统信息.OEM信息.制造商)
    End Sub

    ''' <summary>J7: bytes from the binary serializer read back through 反序列化(Byte()) (its DS-header check passes plain data on).</summary>
    <Fact>
    Public Sub BinaryBytesDeserializeBack()
        Dim s As New 反射.序列化
        Dim back = CType(s.反序列化(s.序列化对象(New List(Of String) From {"a", "b"})), List(Of String))
        Assert.Equal({"a", "b"}, back)
        Assert.Null(s.反序列化(New Byte() {}))
    End Sub
End Class

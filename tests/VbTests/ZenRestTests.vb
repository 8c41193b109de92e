Imports ZENRILIN

''' <summary>ZENRILIN jobs of the remaining files: amount in words, dynamic compilation, object monitor.</summary>
Public Class ZenRestTests
    ''' <summary>J3: 角 and 分 follow the first and second decimal digit; a zero 角 digit is left out.</summary>
    <Fact>
    Public Sub AmountInWordsPutsJiaoAndFenOnTheirDigits()
        Assert.Equal("壹仟贰佰叁拾肆圆伍角陆分", 解析转换.金额转换.数字金额转人民币大写(1234.56D))
        Assert.Equal("壹佰零伍圆柒分", 解析转换.金额转换.数字金额转人民币大写(105.07D))
        Assert.Equal("负玖圆伍角", 解析转换.金额转换.数字金额转人民币大写(-9.5D))
    End Sub

    ''' <summary>J3: amount words read back as the number (壹…玖 by their value; 圆 and 整 carry none).</summary>
    <Fact>
    Public Sub AmountWordsReadBackAsNumber()
        Assert.Equal(1234.56D, 解析转换.金额转换.人民币大写转数字金额("壹仟贰佰叁拾肆圆伍角陆分"))
        Assert.Equal(350D, 解析转换.金额转换.人民币大写转数字金额("叁佰伍拾元整"))
    End Sub

    ''' <summary>J3: the words 数字金额转人民币大写 writes read back, with a leading 拾 (no 壹) and 负.</summary>
    <Fact>
    Public Sub AmountWordsRoundTrip()
        For Each x In {10D, 12D, 19.5D, 100012D, -12.3D, 1234.56D}
            Assert.Equal(x, 解析转换.金额转换.人民币大写转数字金额(解析转换.金额转换.数字金额转人民币大写(x)))
        Next
    End Sub

    ''' <summary>J8: C# source compiles to the given file through CodeDom; bad source gives False and one error entry.</summary>
    <Fact>
    Public Sub DynamicCompileWritesAssemblyAndReportsErrors()
        Dim c As New 反射.动态编译 With {.当前代码语言 = 反射.动态编译.代码语言.CSharp}
        Dim p = IO.Path.Combine(IO.Path.GetTempPath(), "zen_rest_" & Guid.NewGuid().ToString("N") & ".dll")
        c.编译到文件("public class A{}", p)
        Assert.True(IO.File.Exists(p))
        ' No compiler entry (blank text here); the instance step's exception, whose class name is a hidden string, is recorded.
        Assert.NotEqual("", Assert.Single(c.错误信息))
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

    ''' <summary>J15: a language name with its bracket, as 名称 holds it, converts to that language.</summary>
    <Fact>
    Public Sub LanguageNameWithBracketConvertsToLanguage()
        Dim l As 语言和版本.多国语言 = "中文(中国)"
        Assert.Equal("zh-CN", l.标识)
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

    Public Class Sample
        Public A As Integer = 1
        Public D As Date = New Date(2024, 1, 2, 3, 4, 5, DateTimeKind.Utc)
    End Class

    ''' <summary>J4: readings of a character from the shipped pinyin table, prefix test, and characters by reading.</summary>
    <Fact>
    Public Sub PinyinOfCharacterAndCharactersOfPinyin()
        Assert.Equal({"zhong"}, 解析转换.字符与拼音.字符转拼音("中"c))
        Assert.True(解析转换.字符与拼音.字符拼音以指定拼音开头("中"c, " ZH "))
        Assert.Contains("中", 解析转换.字符与拼音.获取包含拼音的字符列表("zhong"))
    End Sub

    ''' <summary>J6: a parser takes its byte slice and converts it; a parser whose trigger fails reads Nothing for that packet.</summary>
    <Fact>
    Public Sub FrameParserSlicesConvertsAndHonoursTrigger()
        Dim p As New 解析转换.Bytes解析包
        p.添加解析器("v", 2, 2, Function(b) BitConverter.ToInt16(b, 0))
        p.添加解析器("t", 0, 1, Function(b) b(0) = 9, Function(b) b(0))
        p.解析数据(New Byte() {0, 0, 1, 0})
        Assert.Equal("1", p("v"))
        Assert.Null(p("t"))
        Assert.Throws(Of Exception)(Sub() p.添加解析器("v", 0, 1, Function(b) b(0)))
    End Sub

    ''' <summary>J6: a parser with a dictionary gives the entry of this packet's bytes ("01" → "ON"), through either parse call.</summary>
    <Fact>
    Public Sub FrameParserLooksUpThisPacketInItsDictionary()
        Dim d As New 神扩展.DORVAZO.TripleEntryCollection(Of Object, Object, Boolean)
        d.添加("01", "ON", True)
        d.添加("00", "OFF", True)
        Dim p As New 解析转换.Bytes解析包
        p.添加解析器("s", 1, 1, Nothing, Nothing, d)
        p.解析数据(New Byte() {9, 1})
        Assert.Equal("ON", p("s"))
        Assert.Equal("OFF", p.解析数据("s", New Byte() {9, 0}).解析结果)
    End Sub

    ''' <summary>J7: JSON text of an object with its date written as a plain local date with milliseconds.</summary>
    <Fact>
    Public Sub JsonWritesPlainDates()
        Dim d = New Date(2024, 1, 2, 3, 4, 5, DateTimeKind.Utc).ToLocalTime().ToString("yyyy-MM-dd HH:mm:ss.fff")
        Assert.Equal("{""A"":1,""D"":""" & d & """}", 反射.Json序列化.序列化(New Sample))
    End Sub

    ''' <summary>J7: a 2-row table keeps both rows through its JSON text; the DS2 bytes are the plain header, the mark and a zero byte before the data.</summary>
    <Fact>
    Public Sub TableJsonKeepsEveryRowAndDs2BytesCarryMark()
        Dim dt As New DataTable("A")
        dt.Columns.Add("x")
        dt.Rows.Add("1")
        dt.Rows.Add("2")
        Dim back = 反射.Json序列化.Datatable反序列化(反射.Json序列化.DataTable序列化(dt))
        Assert.Equal({"1", "2"}, back.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray())
        Dim b = 神扩展.神扩展.序列化成Bytes数组_DS格式2(New List(Of String), "HDR")
        Assert.Equal("HEADER_PLAINHDR" & ChrW(0), Text.Encoding.UTF8.GetString(b, 0, 16))
    End Sub

    ''' <summary>J9: the object monitor raises its event when a watched field changes.</summary>
    <Fact>
    Public Sub ObjectMonitorReportsChangedField()
        Dim m As New 反射.对象监视器
        Dim n As Integer
        AddHandler m.字段或属性值已更改, Sub() Threading.Interlocked.Increment(n)
        Dim f As New Sample
        m.Add(f)
        Dim 之前 = n
        f.A = 5
        Dim t = Date.Now
        While n = 之前 AndAlso (Date.Now - t).TotalSeconds < 5
            Threading.Thread.Sleep(20)
        End While
        Assert.True(n > 之前)
    End Sub

    ''' <summary>J18: a tree bound to a folder lists its subfolders; expanding one loads its own subfolders in place of the placeholder.</summary>
    <Fact>
    Public Sub TreeBoundToFolderLoadsSubfoldersOnExpand()
        Dim root = IO.Path.Combine(IO.Path.GetTempPath(), "zen_rest_tv_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(root, "a", "x"))
        IO.Directory.CreateDirectory(IO.Path.Combine(root, "b"))
        Dim T As New TreeView With {.PathSeparator = "/"}
        控件.TreeView控件.将节点绑定到文件系统(T, root, True)
        Assert.Contains(root & "/b", 控件.TreeView控件.导出TreeView节点(T))
        控件.TreeView控件.添加路径节点到TreeView(T, root & "/a").Expand()
        Dim 节点 = 控件.TreeView控件.导出TreeView节点(T)
        Assert.Contains(root & "/a/x", 节点)
        Assert.DoesNotContain(root & "/a/", 节点)
    End Sub

    ''' <summary>J17: the number editor dialog, given 7 and confirmed with its OK button, hands back 7.</summary>
    <Fact>
    Public Sub NumberEditorReturnsConfirmedValue()
        Dim 编辑器 As New 神扩展.神扩展.数值编辑器("数量", 0D, 10D)
        Dim 结果 As DialogResult
        Using t As New Timer With {.Interval = 100}
            Dim 开始 = Date.Now
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       Dim 数值框 = f.Controls.Find("NumericUpDown1", True).OfType(Of NumericUpDown)().FirstOrDefault()
                                       If 数值框 IsNot Nothing Then
                                           t.Stop()
                                           数值框.Value = 7
                                           f.AcceptButton.PerformClick()
                                       ElseIf (Date.Now - 开始).TotalSeconds > 10 Then
                                           f.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            结果 = 编辑器.ShowDialog()
        End Using
        Assert.Equal(DialogResult.OK, 结果)
        Assert.Equal(7D, 编辑器.编辑后的数值)
    End Sub

    ''' <summary>A number box whose text lies above a new maximum by a fraction is cut back to the maximum.</summary>
    <Fact>
    Public Sub NumberBoxCutsFractionAboveMaximum()
        Using 框 As New DS数字输入框 With {.Text = "100.5"}
            框.最大值 = 100
            Assert.Equal("100", 框.Text)
        End Using
    End Sub

    ''' <summary>J16: the text overlay covers the host's client area with an 80% dark layer, modal to the host, and its task ends when it is closed.</summary>
    <Fact>
    Public Sub TextOverlayDimsHostUntilClosed()
        Dim 所见 As String = Nothing
        Using 宿主 As New Form With {.Size = New Size(300, 200)}
            宿主.Show()
            Using t As New Timer With {.Interval = 200}
                Dim 开始 = Date.Now
                AddHandler t.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If TypeOf f Is 遮罩层 Then
                                               t.Stop()
                                               所见 = $"{f.Visible} {f.Owner Is 宿主} {f.ClientSize = 宿主.ClientSize} {CType(f.BackgroundImage, Bitmap).GetPixel(5, 5).ToArgb():X8}"
                                               f.Close()
                                           ElseIf f IsNot 宿主 AndAlso (Date.Now - 开始).TotalSeconds > 10 Then
                                               f.Close()
                                           End If
                                       Next
                                   End Sub
                t.Start()
                Dim 任务 = 控件.Form窗体.显示窗体遮罩(宿主, "Loading", Color.White, Color.Black, 宿主.Font)
                Assert.True(任务.IsCompleted)
            End Using
        End Using
        Assert.Equal("True True True CC000000", 所见)
    End Sub

    ''' <summary>J19: the port chooser lists this machine's serial ports and the "no port" entry; choosing that entry returns it.</summary>
    <Fact>
    Public Sub PortChooserOffersPortsAndNoPortEntry()
        Dim 列表 As String = Nothing
        Using t As New Timer With {.Interval = 200}
            Dim 开始 = Date.Now
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       Dim 下拉框 = f.Controls.Find("ComboBox1", True).OfType(Of ComboBox)().FirstOrDefault()
                                       If 下拉框 IsNot Nothing AndAlso 下拉框.Items.Count > 0 Then
                                           t.Stop()
                                           列表 = String.Join("|", 下拉框.Items.Cast(Of String)())
                                           下拉框.SelectedItem = "无可用串口 "
                                           f.AcceptButton.PerformClick()
                                       ElseIf (Date.Now - 开始).TotalSeconds > 10 Then
                                           f.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            Assert.Equal("无可用串口 ", 串口选择.SelectPort())
        End Using
        Dim 端口 = IO.Ports.SerialPort.GetPortNames().OrderBy(Function(x) x).Select(Function(x) x & ":-未检测")
        Assert.Equal(String.Join("|", 端口.Concat({"无可用串口 "})), 列表)
    End Sub

    ''' <summary>J5: width conversion both ways; a date the lunar calendar can't take falls back to the English date text.</summary>
    <Fact>
    Public Sub WidthConversionAndLunarFallback()
        Assert.Equal("Ａｂ１", 解析转换.数组输出.半角转全角("Ab1"))
        Assert.Equal("Ab1", 解析转换.数组输出.全角转半角("Ａｂ１"))
#Disable Warning BC40000
        Assert.Equal("Wednesday, January 1, 1800", 解析转换.数组输出.公历转农历(#1800-01-01#))
#Enable Warning BC40000
    End Sub

    Public Class WithSecret
        Private _secret As Integer = 42
    End Class

    ''' <summary>J10: a private field is read by name.</summary>
    <Fact>
    Public Sub PrivateMemberReadByName()
        Assert.Equal(42, 神扩展.神扩展.获取内部成员值(New WithSecret, "_secret"))
    End Sub

    Private Shared Sub 鼠标(c As Control, 方法 As String, x As Integer, y As Integer)
        c.GetType().GetMethod(方法, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ''' <summary>J18: dragging node A onto node B (a tree without images) raises 节点拖放完毕 and moves A under B.</summary>
    <Fact>
    Public Sub DraggedNodeMovesUnderTarget()
        Using f As New Form With {.Size = New Size(300, 300)}
            Dim tv As New TreeView With {.Dock = DockStyle.Fill}
            f.Controls.Add(tv)
            Dim a = tv.Nodes.Add("A"), b = tv.Nodes.Add("B")
            f.Show()
            Dim 拖放 As New TV节点拖放
            Dim 事件 As String = Nothing
            AddHandler 拖放.节点拖放完毕, Sub(s, 原节点, 目标, ByRef 移动, ByRef 展开, ByRef 选中) 事件 = 原节点.Text & ">" & 目标.Text
            拖放.绑定TV(tv)
            鼠标(tv, "OnMouseDown", a.Bounds.X + 2, a.Bounds.Y + 2)
            鼠标(tv, "OnMouseMove", b.Bounds.X + 8, b.Bounds.Y + 8)
            鼠标(tv, "OnMouseUp", b.Bounds.X + 2, b.Bounds.Y + 2)
            Assert.Equal("A>B", 事件)
            Assert.Equal({"B"}, tv.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal("A", b.Nodes(0).Text)
        End Using
    End Sub

    ''' <summary>J18: a drag straight down (no sideways move) from node A onto node B still moves A under B.</summary>
    <Fact>
    Public Sub NodeDraggedStraightDownMovesUnderTarget()
        Using f As New Form With {.Size = New Size(300, 300)}
            Dim tv As New TreeView With {.Dock = DockStyle.Fill}
            f.Controls.Add(tv)
            Dim a = tv.Nodes.Add("A"), b = tv.Nodes.Add("B")
            f.Show()
            Dim 拖放 As New TV节点拖放
            拖放.绑定TV(tv)
            鼠标(tv, "OnMouseDown", a.Bounds.X + 2, a.Bounds.Y + 2)
            鼠标(tv, "OnMouseMove", a.Bounds.X + 2, b.Bounds.Y + 8)
            鼠标(tv, "OnMouseUp", a.Bounds.X + 2, b.Bounds.Y + 2)
            Assert.Equal({"B"}, tv.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal("A", b.Nodes(0).Text)
        End Using
    End Sub

    ''' <summary>J18: dropping node A onto its own child leaves A and its subtree where they were.</summary>
    <Fact>
    Public Sub NodeDroppedOnOwnChildKeepsSubtree()
        Using f As New Form With {.Size = New Size(300, 300)}
            Dim tv As New TreeView With {.Dock = DockStyle.Fill}
            f.Controls.Add(tv)
            Dim a = tv.Nodes.Add("A"), b = tv.Nodes.Add("B")
            Dim a1 = a.Nodes.Add("A1")
            a.Expand()
            f.Show()
            Dim 拖放 As New TV节点拖放
            拖放.绑定TV(tv)
            鼠标(tv, "OnMouseDown", a.Bounds.X + 2, a.Bounds.Y + 2)
            鼠标(tv, "OnMouseMove", a1.Bounds.X + 8, a1.Bounds.Y + 8)
            鼠标(tv, "OnMouseUp", a1.Bounds.X + 2, a1.Bounds.Y + 2)
            Assert.Equal({"A", "B"}, tv.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal("A1", a.Nodes(0).Text)
            Assert.Empty(a1.Nodes)
        End Using
    End Sub
End Class

Imports Microsoft.Win32
Imports ZENRILIN

Public Class ZenCalnonorTests
    Public Class 计数器
        Public Count As Integer = 5
    End Class
    Public Class 名牌
        Public Name As String = "甲"
    End Class

    ''' <summary>
    ''' J13: the label shows the bound field in place of its variable, and the new value after a refresh;
    ''' a second bound object adds its own field.
    ''' </summary>
    <Fact>
    Public Sub Label_shows_the_value_of_the_bound_field()
        Dim 对象 As New 计数器
        Using 标签 As New CALNONOR()
            标签.Text = "计数 Count"
            标签.变量集.Add("Count")
            标签.Bindings.Add(对象)
            Assert.Equal("计数 5", 标签.GetRawText())
            对象.Count = 7
            标签.RedrawLinks()
            Assert.Equal("计数 7", 标签.GetRawText())
            标签.Text = "计数 Count 名 Name"   ' a new text clears the variables
            标签.变量集.Add("Count")
            标签.变量集.Add("Name")
            标签.Bindings.Add(New 名牌)
            Assert.Equal("计数 7 名 甲", 标签.GetRawText())
        End Using
    End Sub

    ''' <summary>J13: a variable set by name takes the place of the stored one, so reading the name gives it back.</summary>
    <Fact>
    Public Sub Variable_set_by_name_replaces_the_stored_one()
        Dim 变量集 As New CALNONOR.变量集合()
        变量集.Add("Count")
        Dim 新变量 As New CALNONOR.变量("Count", "7")
        变量集("Count") = 新变量
        Assert.Same(新变量, 变量集("count"))
    End Sub

    ''' <summary>
    ''' J2: a first run writes the trial record and shows the licence dialog: the full allowance is
    ''' left; a record issued longer ago than its allowance leaves 0 days (the check then ends the program).
    ''' </summary>
    <Fact>
    Public Sub First_run_writes_the_trial_and_shows_the_licence_dialog()
        Dim 名称 As String = "ZenTrial" & Guid.NewGuid().ToString("N")
        Registry.CurrentUser.CreateSubKey("software").Close()
        Dim 记录 As DS单机授权验证 = Nothing
        Dim 标题 As String = Nothing, 天数 As Integer = -1, 剩余 As Integer = -1, 用完 As Integer = -1
        TestapiForm1Tests.OnUiThread(
            Sub()
                Using 关闭 As New Timer With {.Interval = 200}
                    AddHandler 关闭.Tick, Sub()
                                            For Each f As MainForm In Application.OpenForms.OfType(Of MainForm).ToArray()
                                                标题 = f.Text
                                                记录 = CType(f.LicenseData, DS单机授权验证)
                                                天数 = 记录.可用天数
                                                f.Close()
                                            Next
                                        End Sub
                    关闭.Start()
                    Dim 授权 As New DS单机授权(30, "ABC", 名称, "")
                    剩余 = 授权.授权剩余天数
                    记录.授权生成时间 = Now.AddDays(-40)
                    用完 = 授权.授权剩余天数
                End Using
            End Sub)
        Assert.Equal("ZENRILIN 正版校验", 标题)
        Assert.Equal(30, 天数)
        Assert.Equal(30, 剩余)
        Assert.Equal(0, 用完)
        Using 键 = Registry.CurrentUser.OpenSubKey("software\JiHMa\" & 名称)
            Assert.NotEmpty(CType(键.GetValue("Date"), Byte()))
        End Using
        Registry.CurrentUser.DeleteSubKeyTree("software\JiHMa\" & 名称)
    End Sub
End Class

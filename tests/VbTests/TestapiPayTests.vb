Imports Testapi

' Mono's WinForms (X11) cannot start or run forms on two test threads at once: the test classes run one after another.

Public Class TestapiPayTests
    Private Const Address As String = "127.0.0.1:18932"
    ' One stand-in for the whole run: Form1's requests keep their connection to it open.
    Private Shared ReadOnly Server As New PayServer.PayServer(Address)

    ''' <summary>Opens Form1 with its payment server at serverAddress, clicks a button and waits for TextBox2 to fill
    ''' (or the seconds to pass); check gets the form and the texts of the message boxes it showed.</summary>
    Private Shared Sub Click(serverAddress As String, button As String, check As Action(Of Form1, List(Of String)), Optional seconds As Integer = 30)
        TestapiForm1Tests.OnUiThread(
            Sub()
                Using form As New Form1()
                    For Each setting In {"Payurl/zhifu", "ResultUrl/PayResult"}
                        GetType(Form1).GetField(setting.Split("/"c)(0), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                            SetValue(form, $"http://{serverAddress}/{setting.Split("/"c)(1)}")
                    Next
                    Dim texts As New List(Of String)
                    Dim closer As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                    ' Mono's message box paints its text: read it from the box, and close it without pumping from the tick.
                    AddHandler closer.Tick, Sub()
                                                For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                                                    texts.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                                    box.Close()
                                                Next
                                            End Sub
                    form.Show()
                    Threading.SynchronizationContext.SetSynchronizationContext(New FormContext(form))
                    CType(form.Controls(button), Button).PerformClick()
                    TestapiForm1Tests.CloseMessageBoxes(Function() form.Controls("TextBox2").Text <> "", seconds)
                    closer.Stop()
                    check(form, texts)
                End Using
            End Sub)
    End Sub

    ''' <summary>Runs the form's awaited continuations on its own thread: Mono's WindowsFormsSynchronizationContext
    ''' sends them to the first thread of the process that made a control, gone by the second test.</summary>
    Private Class FormContext
        Inherits Threading.SynchronizationContext
        Private ReadOnly form As Form

        Sub New(form As Form)
            Me.form = form
        End Sub

        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
            form.BeginInvoke(d, state)
        End Sub
    End Class

    <Fact>
    Public Sub Button1_shows_the_QR_code_of_the_order_and_then_payment_failed_while_unpaid()
        Dim tradeNo As String = Nothing
        Dim created = Sub(t As String) tradeNo = t
        AddHandler Server.OrderCreated, created
        Try
            Click(Address, "Button1",
                  Sub(form, texts)
                      Assert.Equal("支付失败", form.Controls("TextBox2").Text)
                      Dim expected = New QRCoder.QRCodeGenerator().CreateQrCode($"http://{Address}/pay?trade_no={tradeNo}", QRCoder.QRCodeGenerator.ECCLevel.Q).ModuleMatrix
                      Dim image = CType(CType(form.Controls("PictureBox1"), PictureBox).Image, Bitmap)
                      Assert.Equal(expected.Count * 10, image.Width)
                      For i = 0 To expected.Count * expected.Count - 1
                          Assert.Equal(expected(i \ expected.Count)(i Mod expected.Count), image.GetPixel((i Mod expected.Count) * 10 + 5, (i \ expected.Count) * 10 + 5).GetBrightness() < 0.5)
                      Next
                  End Sub)
        Finally
            RemoveHandler Server.OrderCreated, created
        End Try
    End Sub

    <Fact>
    Public Sub Button1_shows_the_key_of_an_order_the_test_marked_paid_and_keeps_it_for_the_next_start()
        Dim key As String = Nothing
        Dim created = Sub(t As String) key = Server.MarkPaid(t)
        AddHandler Server.OrderCreated, created
        Try
            Click(Address, "Button1",
                  Sub(form, texts)
                      Assert.Equal(key, form.Controls("TextBox2").Text)
                      Assert.Equal(key, form.ReadRegistryValue("Software\MyApp")) ' what Form1_Load shows
                  End Sub)
            Assert.NotEmpty(key)
        Finally
            RemoveHandler Server.OrderCreated, created
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\MyApp", True)?.DeleteValue("EXEKey", False)
        End Try
    End Sub

    <Fact>
    Public Sub Button1_reports_a_failed_connection_with_no_server()
        Click("127.0.0.1:18939", "Button1",
              Sub(form, texts)
                  Assert.Contains(texts, Function(t) t.Contains("服务器连接失败"))
                  Assert.Equal("", form.Controls("TextBox2").Text)
              End Sub, 3)
    End Sub

    <Fact>
    Public Sub Button2_shows_the_cpu_id_of_this_machine()
        Click("127.0.0.1:18939", "Button2",
              Sub(form, texts)
                  Assert.Matches("^[0-9A-F]{16}$", form.Controls("TextBox3").Text)
                  Assert.Equal(form.获取Cpu序列号(), form.Controls("TextBox3").Text)
              End Sub, 0)
    End Sub
End Class

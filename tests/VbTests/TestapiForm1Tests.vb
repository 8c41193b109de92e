Imports System.Threading
Imports Testapi

Public Class TestapiForm1Tests
    ''' <summary>Runs a job on an STA thread with a message loop, closing the modal boxes the form shows.</summary>
    Friend Shared Sub OnUiThread(job As Action)
        ' An exception on the job's thread would not fail the test, so it is caught there and
        ' rethrown on the test thread wrapped with its cause.
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    job()
                                Catch ex As Exception
                                    failure = ex
                                End Try
                            End Sub)
        ' WinForms needs a single-threaded apartment on the thread that creates forms.
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ' The job gets at most 60 seconds before the test fails.
        Assert.True(t.Join(60000), "the UI job did not finish")
        If failure IsNot Nothing Then Throw New Exception("UI job failed", failure)
    End Sub

    ''' <summary>Closes the message boxes the form opens and returns their texts.</summary>
    Friend Shared Function CloseMessageBoxes(until As Func(Of Boolean), Optional seconds As Integer = 30) As List(Of String)
        ' Each pass closes every open message box, records its control texts joined with "|" and
        ' pumps messages; passes repeat until the condition holds or the seconds run out, so a
        ' condition that is already true with 0 seconds gives exactly one pass.
        Dim texts As New List(Of String)
        Dim stopAt = Now.AddSeconds(seconds)
        Do
            ' OpenForms changes as boxes close, so it is copied to an array before the loop.
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If f.GetType().Name.Contains("MessageBox") Then
                    texts.Add(String.Join("|", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                    f.Close()
                End If
            Next
            Application.DoEvents()
            Thread.Sleep(20)
        Loop Until until() OrElse Now > stopAt
        Return texts
    End Function

    <Fact>
    Public Sub Form1_starts_and_reads_cpu_id_and_ip_from_this_machine()
        OnUiThread(Sub()
                       Using form As New Form1()
                           ' The timer ticks every 200 ms while Show runs, closing any message box
                           ' the form's load opens, one pass per tick.
                           Dim closer As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
                           AddHandler closer.Tick, Sub() CloseMessageBoxes(Function() True, 0)
                           form.Show()
                           closer.Stop()
                           Assert.True(form.Visible)
                           Assert.Contains(form.Controls.Cast(Of Control), Function(c) c.Text = "生成二维码")
                           Dim ip = form.获取内网Ip()
                           Dim machineIps = Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().
                               SelectMany(Function(n) n.GetIPProperties().UnicastAddresses).Select(Function(a) a.Address.ToString())
                           ' The IP may be empty; when it is not, it must be one of this machine's
                           ' unicast addresses.
                           If ip <> "" Then Assert.Contains(ip, machineIps)
                           ' The CPU id is 16 upper-case hex digits.
                           Assert.Matches("^[0-9A-F]{16}$", form.获取Cpu序列号())
                       End Using
                   End Sub)
    End Sub
End Class

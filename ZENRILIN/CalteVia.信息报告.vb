' Gathers environment details, hardware details and the registered web APIs into CRLF-joined text,
' packs the server information object into compressed bytes, and sweeps stale per-method request
' timestamps. BuildReport and BuildSummary open with the same six environment lines.
' RemoveExpiredRequests walks the same _webApis list that BuildReport reads, and it blocks its
' thread while the single-IP call limit stays enabled.
Namespace ZENRILIN

    Partial Public Class CalteVia

        ''' <summary>
        ''' An exception outside the hardware block replaces the whole report with a fixed message.
        ''' A failure inside it only drops the hardware lines that were not yet added.
        ''' </summary>
        Friend Function BuildReport() As String
            Try
                Dim lines As New List(Of String)
                With lines
                    .Add("CalteVia信息")
                    .Add(String.Concat("计算机名:", Environment.MachineName))
                    .Add(String.Concat("用户名:", Environment.UserName))
                    .Add(String.Concat("系统目录:", Environment.SystemDirectory))
                    .Add(String.Format("处理器数量:{0} 运行时版本:{1}", Environment.ProcessorCount, Environment.Version))
                    .Add(String.Concat("启动参数:", Join(Environment.GetCommandLineArgs(), " ")))
                    .Add("")
                    .Add("API列表")
                    .Add(String.Concat("API数量", _webApis.Count))
                    For apiIndex As Integer = 0 To _webApis.Count - 1
                        Dim api As WebAPI = _webApis(apiIndex)
                        .Add(String.Format("API{0}名称:{1}", apiIndex + 1, api.ToString()))
                        ' Each method line is followed by a blank line, so an API with two methods
                        ' yields its name, then method, blank, method, blank.
                        For methodIndex As Integer = 0 To api._methods.Count - 1
                            .Add(String.Format("API{0}使用方法{1}", apiIndex + 1, api._methods(methodIndex).ToString()))
                            .Add("")
                        Next
                    Next
                    .Add("API说明列表")
                    Try
                        .Add(String.Format("操作系统:{0} {1}", My.Computer.Info.OSFullName, My.Computer.Info.OSVersion))
                        ' Entry 0 is read here, and the loop below starts at 1 so it is not
                        ' repeated. An empty CPU list throws here and ends the hardware section.
                        .Add(String.Concat("CPU:", 硬件信息.获取硬件信息(硬件信息.硬件选择.CPU处理器)(0)))
                        Dim cpus As List(Of String) = 硬件信息.获取硬件信息(硬件信息.硬件选择.CPU处理器)
                        For cpuIndex As Integer = 1 To cpus.Count - 1
                            .Add(String.Concat("CPU:", cpus(cpuIndex)))
                        Next
                        .Add(String.Concat("内存:", ZENRILIN.神扩展.神扩展.转换容量单位(My.Computer.Info.TotalPhysicalMemory, False)))
                        Dim disks As List(Of String) = 硬件信息.获取硬件信息(硬件信息.硬件选择.硬盘驱动器)
                        For diskIndex As Integer = 0 To disks.Count - 1
                            .Add(String.Concat("硬盘:", disks(diskIndex)))
                        Next
                    Catch ex As Exception
                    End Try
                End With
                Return Join(lines.ToArray(), vbCrLf)
            Catch ex As Exception
                Return vbCrLf & "Can Not Get API Information."
            End Try
        End Function

        ''' <summary>
        ''' Returns only BuildReport's opening environment lines, without the API or hardware parts,
        ''' and returns "No" on any exception.
        ''' </summary>
        Friend Function BuildSummary() As String
            Try
                Return Join(New List(Of String) From {
                    "CalteVia信息",
                    String.Concat("计算机名:", Environment.MachineName),
                    String.Concat("用户名:", Environment.UserName),
                    String.Concat("系统目录:", Environment.SystemDirectory),
                    String.Format("处理器数量:{0} 运行时版本:{1}", Environment.ProcessorCount, Environment.Version),
                    String.Concat("启动参数:", Join(Environment.GetCommandLineArgs(), " "))}.ToArray(), vbCrLf)
            Catch ex As Exception
                Return "No"
            End Try
        End Function

        Friend Function SerializeToBytes() As Byte()
            ' Serializes 服务端信息 as CalteVia信息 with the DS-format helper, then compresses the
            ' resulting bytes.
            Return ZENRILIN.神扩展.神扩展.压缩Bytes数组(ZENRILIN.神扩展.神扩展.序列化成Bytes数组_DS格式(Of CalteVia信息)(Me.服务端信息))
        End Function

        Friend Sub RemoveExpiredRequests()
            Do While Me.配置.启用单IP调用限制
                Try
                    For Each api As WebAPI In _webApis
                        For Each method As APIMehods In api._methods
                            ' A limit of 0 keeps no timestamps, so the list is emptied on every
                            ' pass.
                            If method.CallIntervalLimit = 0 Then
                                If method.RequestTimes.Count <> 0 Then method.RequestTimes.Clear()
                            Else
                                ' Walking backwards lets RemoveAt run without shifting entries
                                ' that are still to be visited. With a 10-second limit, a request
                                ' 4 seconds old is kept and one 12 seconds old is removed.
                                For index As Integer = method.RequestTimes.Count - 1 To 0 Step -1
                                    Dim request As IP请求时间 = method.RequestTimes(index)
                                    If Math.Abs(DateDiff(DateInterval.Second, request.RequestTime, Now)) < method.CallIntervalLimit Then
                                        Continue For
                                    Else
                                        method.RequestTimes.RemoveAt(index)
                                    End If
                                Next
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
                ' The setting is re-read before each pass, so turning it off ends the loop after
                ' the current 30 ms pause.
                Threading.Thread.Sleep(30)
            Loop
        End Sub

    End Class

End Namespace

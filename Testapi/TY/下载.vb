' Downloads an HTTP resource to a local file and reports sizes, speed, progress, completion and
' errors through events instead of return values. Set 下载连接 first, because both 获取目标大小 and 开始下载
' build a new request from it. 获取目标大小 only reads Content-Length and raises 获取目标大小事件 with a
' formatted size. 开始下载 streams the body to disk, raising progress events about once per second and
' a final set of events at the end.
Imports System.IO
Imports System.Net

Namespace TY

    Public Class TYXZ下载
        Public Sub New()
            下载连接_a = ""
        End Sub

        Private Property 下载连接_a As String

        Public Delegate Sub 异常事件EventHandler(ByVal 异常 As Exception)
        Public Delegate Sub 获取目标大小事件EventHandler(ByVal s As String)
        Public Delegate Sub 已下载大小事件EventHandler(ByVal s As String)
        Public Delegate Sub 下载速度事件EventHandler(ByVal s As String)
        Public Delegate Sub 下载进度事件EventHandler(ByVal s As Double)
        Public Delegate Sub 下载完成事件EventHandler()
        Public Event 获取目标大小事件 As 获取目标大小事件EventHandler
        Public Event 异常事件 As 异常事件EventHandler
        Public Event 已下载大小事件 As 已下载大小事件EventHandler
        Public Event 下载速度事件 As 下载速度事件EventHandler
        Public Event 下载进度事件 As 下载进度事件EventHandler
        Public Event 下载完成事件 As 下载完成事件EventHandler

        Public Property 下载连接 As String
            Get
                Return 下载连接_a
            End Get
            Set(ByVal value As String)
                下载连接_a = value
            End Set
        End Property

        Public Sub 获取目标大小()
            ' This method has no Try block, so request or parse failures propagate to the caller
            ' instead of going to 异常事件.
            Dim request As HttpWebRequest = CType(WebRequest.Create(下载连接), HttpWebRequest)
            Dim response As HttpWebResponse = CType(request.GetResponse, HttpWebResponse)
            Dim headers As WebHeaderCollection = response.Headers
            Dim size As Long = CLng(headers.Get("Content-Length"))
            ' Bytes are converted to MB with two decimals, e.g. 5,242,880 bytes gives 5 and the
            ' string "5MB"; above 1024 MB the value is divided again, e.g. 2048 MB gives "2GB".
            Dim size_temp = Math.Round((size / 1024) / 1024, 2)
            Dim size_string As String

            If size_temp > 1024 Then
                size_string = Math.Round(size_temp / 1024, 2) & "GB"
            Else
                size_string = size_temp & "MB"
            End If
            ' The response is closed before the event is raised, so handlers never hold an open
            ' connection.
            response.Close()
            RaiseEvent 获取目标大小事件(size_string)
        End Sub

        ''' <summary>
        ''' 开始下载
        ''' </summary>
        Public Sub 开始下载(ByVal 保存路径 As String)
            ' Every exception inside the download, including file creation and network errors, is
            ' passed to 异常事件 and not rethrown.
            Try
                Dim write_time As Date = Now
                Dim downloadRequest As HttpWebRequest = CType(WebRequest.Create(下载连接), HttpWebRequest)
                Dim downloadResponse As HttpWebResponse = CType(downloadRequest.GetResponse, HttpWebResponse)
                Dim headers As WebHeaderCollection = downloadResponse.Headers
                Dim size As Long = CLng(headers.Get("Content-Length"))
                Dim size_temp = Math.Round((size / 1024) / 1024, 2)
                Dim size_string As String

                If size_temp > 1024 Then
                    size_string = Math.Round(size_temp / 1024, 2) & "GB"
                Else
                    size_string = size_temp & "MB"
                End If
                Dim responseStream As Stream = downloadResponse.GetResponseStream
                Dim 文件流 As New FileStream(保存路径, FileMode.Create)
                Dim 经过秒数 As Integer
                Dim downloadSize As Long = 0
                Dim 本秒下载的队列大小 As Long = 0
                ' A VB array bound is the upper index, so the buffer holds 513 bytes.
                Dim Bytes() As Byte = New Byte(512) {}
                Dim count As Long = responseStream.Read(Bytes, 0, Bytes.Length)
                Do While (count > 0)
                    文件流.Write(Bytes, 0, count)
                    经过秒数 = DateDiff(DateInterval.Second, write_time, Now)
                    downloadSize += count
                    本秒下载的队列大小 += count
                    If 经过秒数 >= 1 Then
                        Dim size_Downloaded_temp = Math.Round((downloadSize / 1024) / 1024, 2)

                        If size_Downloaded_temp > 1024 Then
                            RaiseEvent 已下载大小事件(Math.Round(size_Downloaded_temp / 1024, 2) & "GB")
                        Else
                            RaiseEvent 已下载大小事件(size_Downloaded_temp & "MB")
                        End If

                        ' Speed is bytes since the last report divided by elapsed seconds, in KB;
                        ' e.g. 3,145,728 bytes over 2 seconds gives 1536 KB, which exceeds 1024,
                        ' so "1.5MB/秒" is reported.
                        Dim sedu_temp = Math.Round(((本秒下载的队列大小 / 经过秒数) / 1024), 2)

                        If sedu_temp > 1024 Then
                            RaiseEvent 下载速度事件(Math.Round((本秒下载的队列大小 / 经过秒数) / 1024 / 1024, 2) & "MB/秒")
                        Else
                            RaiseEvent 下载速度事件(sedu_temp & "KB/秒")
                        End If

                        RaiseEvent 下载进度事件(Math.Round((downloadSize / size) * 100, 2))
                        ' Resetting the timestamp and the per-interval byte counter starts the
                        ' next speed window.
                        write_time = Now
                        本秒下载的队列大小 = 0
                    End If
                    ' DoEvents lets the calling thread's Windows Forms message queue run between
                    ' reads, so UI handlers of these events can repaint during a synchronous
                    ' download.
                    Application.DoEvents()
                    count = responseStream.Read(Bytes, 0, Bytes.Length)
                Loop

                ' The final reports use the Content-Length size string and fixed speed 0 and
                ' progress 100, rather than the last measured values.
                RaiseEvent 已下载大小事件(size_string)
                RaiseEvent 下载速度事件(0)
                RaiseEvent 下载进度事件(100)
                ' The file stream is closed only after 下载完成事件 returns, so completion handlers run
                ' while the file is still open.
                RaiseEvent 下载完成事件()

                文件流.Close()
                responseStream.Close()
            Catch ex As Exception
                RaiseEvent 异常事件(ex)
            End Try
        End Sub

    End Class

End Namespace

Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports System.Text
Imports QRCoder
Imports ePayNET
Imports System.Net.Http
Public Class Form1
    Dim pay As New PayHelper(1004, "YOUR_MERCHANT_KEY")
    ''' <summary>
    ''' If only falls back when the AppSettings key is missing (Nothing), so an empty value in the
    ''' config file is used as it is rather than replaced by the built-in address.
    ''' </summary>
    Dim Payurl As String = If(System.Configuration.ConfigurationManager.AppSettings("Payurl"), "http://203.0.113.10:80/zhifu")
    ''' <summary>
    ''' Address for the follow-up request in 获取支付信息, which asks the server for the payment status
    ''' and the key after the QR code is shown; it uses the same config-or-default rule as Payurl.
    ''' </summary>
    Dim ResultUrl As String = If(System.Configuration.ConfigurationManager.AppSettings("ResultUrl"), "http://203.0.113.10/PayResult")
    ''' <summary>
    ''' Set by a background task started in Form1_Load, so anything that reads it gets whatever
    ''' value is present when it runs.
    ''' </summary>
    Dim CPUid As String
    ''' <summary>
    ''' Holds trade_no from the last order response whose code was 1, and is sent back as 商户订单号 in
    ''' the follow-up request.
    ''' </summary>
    Dim 订单号 As String
    Dim IP As String

    Private Sub PictureIamge(qrtext As String)

        Dim Bitmap = GenerateQRCode(qrtext)
        PictureBox1.Image = Bitmap
    End Sub
    ''' <summary>
    ''' ECC level Q lets a QR code still be read with about a quarter of it damaged, and
    ''' GetGraphic(10) draws each module as 10 by 10 pixels; Using disposes the generator and data,
    ''' but the returned Bitmap belongs to the PictureBox.
    ''' </summary>
    Private Function GenerateQRCode(qrtext As String) As Bitmap
        Using generator As New QRCodeGenerator(), data = generator.CreateQrCode(qrtext, QRCodeGenerator.ECCLevel.Q)
            Return New QRCode(data).GetGraphic(10)
        End Using
    End Function
    ''' <summary>
    ''' Creates an order on a worker thread, shows the returned qrcode text as a QR image, then
    ''' starts the follow-up request that fetches the key.
    ''' </summary>
    Private Async Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            '这里声明一个局部变量保存查询返回结果否则可能出现线程异步多线程取值不对
            Dim Resultdata As String = String.Empty
            ' GetKey blocks until the server answers, so it runs off the UI thread; Resultdata is
            ' only read after Await resumes here.
            Await Task.Run(Sub()
                               ' Only the order number and the payment type are set; the other
                               ' properties are sent as JSON nulls, because Json.NET writes null
                               ' properties by default.
                               Dim payinfo As New MyPayinfo With {
                               .商户订单号 = Now().ToFileTimeUtc,
                               .支付方式 = "wxpay"
                               }
                               ' GetKey returns "" after a WebException, which is why an empty
                               ' string is treated below as a failed connection.
                               Resultdata = GetKey(payinfo, Payurl)
                           End Sub)
            If String.IsNullOrEmpty(Resultdata) Then
                MessageBox.Show("服务器连接失败")
                Return
            End If


            ' code is a String, and comparing it with 1 converts it to a number: "1" passes, while
            ' a non-numeric code throws an InvalidCastException that the outer Catch takes.
            Dim result As MyResult = JsonConvert.DeserializeObject(Of MyResult)(Resultdata)
            '        {"code":1,"msg":"数据请求成功","out_trade_no":"1700316948652531200","type":"wxpay","pid":1004,"addtime":"2024-03-16 16:29:14","endtime":"2024-03-16 16:44:14","name":"\u5fae\u4fe1\u6253\u8d5e","money":"10.00","param":"\u9884\u7559\u53c2\u6570","buyer":"\u8d2d\u4e70\u8005","payurl":null,"status":0,"trade_no":null,"qrcode":"https:\/\/wx.tenpay.com\/f2f?t=2700356823704856064&f=pc"}

            If result.code = 1 Then
                '调用二维码生成函数
                PictureIamge(result.qrcode)
                订单号 = result.trade_no
                获取支付信息(ResultUrl, New MyPayinfo() With {.CPUID = CPUid, .用户IP地址 = IP, .商户订单号 = 订单号})

            Else
                ' Reached when the server answered but code is not 1, for example code 0 with an
                ' error msg.
                MessageBox.Show("二维码获取失败")
                Return
            End If

        Catch ex As Exception
            ' 处理异常，可能是网络问题或其他错误


        End Try


    End Sub
    'Mypayinfo 类包含cpuid   ip 商户订单号 再带上转账成功地址
    Private Sub 获取支付信息(url As String, mypay As MyPayinfo)
        Try
            ' The task is not awaited, so this method returns at once, and exceptions thrown
            ' inside the lambda never reach the Catch at the end.
            Task.Run(Sub()
                         '创建局部变量保存返回结果
                         Dim cy As String = String.Empty
                         '转化请求体为json
                         Dim jsonmodel As String = JsonConvert.SerializeObject(mypay)
                         '设置或者获取请求体
                         Dim data As Byte() = Encoding.UTF8.GetBytes(jsonmodel)
                         '转化请求目标为比较方便的httpweb的请求
                         Dim request As HttpWebRequest = WebRequest.Create(url)
                         request.Method = "POST"
                         request.ContentType = "application/json"
                         ' ContentLength must be the UTF-8 byte count, not the string length: each
                         ' Chinese property name such as 商户订单号 is 5 characters but 15 bytes.
                         request.ContentLength = data.Length
                         ' GetResponse waits up to 120000 ms, two minutes, before it fails with a
                         ' timeout WebException.
                         request.Timeout = 120000
                         '写请求体
                         Using reqStream As Stream = request.GetRequestStream()
                             reqStream.Write(data, 0, data.Length)
                         End Using
                         Try

                             ' HttpWebRequest also raises a WebException for non-success status
                             ' codes, so those end up in the Catch below as well.
                             Using response As HttpWebResponse = request.GetResponse()
                                 ' 使用 GetResponseStream() 方法将响应作为流读取出来
                                 Using responseStream As Stream = response.GetResponseStream()
                                     ' 或者使用 StreamReader 直接读取响应的文本内容
                                     Using reader As New StreamReader(responseStream)
                                         cy = reader.ReadToEnd()

                                     End Using
                                 End Using
                             End Using
                         Catch ex As WebException
                             MessageBox.Show("网络请求失败：" & ex.Message)
                             Return
                         End Try
                         Dim Result As MyResult = Nothing
                         Try
                             ' An empty body deserializes to Nothing rather than throwing, and the
                             ' Nothing check below handles that case.
                             Result = JsonConvert.DeserializeObject(Of MyResult)(cy)
                         Catch ex As JsonException
                             MessageBox.Show("JSON 反序列化失败：" & ex.Message)
                             Return
                         End Try
                         Dim status As Boolean = False
                         ' Both code and status must convert to 1; the sample reply in
                         ' Button1_Click has status 0, which here shows 支付失败. AndAlso stops before
                         ' the property reads when Result is Nothing.
                         If Not Result Is Nothing AndAlso Result.code = 1 AndAlso Result.status = 1 Then
                             status = True
                         End If
                         '调用主线程
                         Me.Invoke(Sub()
                                       If status = True Then
                                           TextBox2.Text = Result.Key
                                           ' Stores the key under HKCU Software\MyApp as value
                                           ' EXEKey, the same place Form1_Load reads it back from.
                                           WriteRegistryValue("Software\MyApp", Result.Key)
                                       Else
                                           TextBox2.Text = "支付失败"
                                       End If
                                   End Sub)

                     End Sub)
        Catch ex As Exception
            MessageBox.Show("发生异常：" & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' CreateSubKey opens the key or creates it if it is missing; any failure is swallowed, so a
    ''' failed write leaves the earlier value and gives no message.
    ''' </summary>
    Public Sub WriteRegistryValue(ByVal keyname As String, ByVal KeyValue As String)
        Try
            Using regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyname)
                If regkey IsNot Nothing Then
                    regkey.SetValue("EXEKey", KeyValue)
                End If
            End Using
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Registry.GetValue returns Nothing both when the key is absent and when EXEKey is missing, so
    ''' either case returns "", as does any exception.
    ''' </summary>
    Public Function ReadRegistryValue(ByVal str As String) As String
        Try
            Dim keyname As String = String.Empty
            Dim url As String = String.Format("HKEY_CURRENT_USER\{0}", str)
            Dim o = My.Computer.Registry.GetValue(url, "EXEKey", Nothing)
            If Not o Is Nothing Then
                keyname = o.ToString
            End If
            Return keyname
        Catch ex As Exception
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Synchronous POST of mypay as JSON, returning the raw reply body; a WebException gives "",
    ''' while other exceptions pass on to the caller.
    ''' </summary>
    Public Function GetKey(mypay As MyPayinfo, url As String) As String
        Dim xs As String
        Try

            Dim json As String = JsonConvert.SerializeObject(mypay)

            Dim mydata As Byte() = Encoding.UTF8.GetBytes(json)

            ' 创建请求
            Dim request As HttpWebRequest = WebRequest.Create(url)
            request.Method = "POST"
            request.ContentType = "application/json"
            request.ContentLength = mydata.Length
            ' 写入请求数据
            Using reqStream As Stream = request.GetRequestStream()
                reqStream.Write(mydata, 0, mydata.Length)
            End Using

            ' 获取之前建立的响应地址
            Using response As HttpWebResponse = request.GetResponse()
                ' 使用 GetResponseStream() 方法将响应作为流读取出来
                Using responseStream As Stream = response.GetResponseStream()
                    ' 或者使用 StreamReader 直接读取响应的文本内容
                    Using reader As New StreamReader(responseStream)
                        xs = reader.ReadToEnd()

                    End Using
                End Using
            End Using

            Return xs

        Catch ex As WebException
            ' 网络请求出错
            Console.WriteLine("Exception occurred: " & ex.Message)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' HttpClient version of GetKey that waits on .Result: it returns the body on a 2xx status,
    ''' Nothing on any other status, and "" on an exception.
    ''' </summary>
    Public Function Getkeynsny(mypayinfo As MyPayinfo, url As String) As String
        Try
            ' 创建 HttpClient 实例
            Dim client As New HttpClient()

            ' 将请求体对象转换为字符串
            Dim jsonRequest As String = JsonConvert.SerializeObject(mypayinfo)

            ' 创建 StringContent 对象，并设置字符编码以及 MIME 类型
            Dim content As New StringContent(jsonRequest, Encoding.UTF8, "application/json")

            ' 发送 POST 请求
            Dim response As HttpResponseMessage = client.PostAsync(url, content).Result

            ' 检查响应状态码
            If response.IsSuccessStatusCode Then
                ' 读取响应内容
                Dim responseBody As String = response.Content.ReadAsStringAsync().Result
                Return responseBody


            Else
                Console.WriteLine("Error: " & response.StatusCode)
                Return Nothing
            End If
        Catch ex As Exception
            ' 处理异常
            Return ""
        End Try
    End Function
    '获取Cpu序列号函数
    Function 获取Cpu序列号() As [String]
        ' Uses late-bound WMI through the winmgmts moniker: it returns ProcessorId of the first
        ' Win32_Processor item whose ToString is not empty, or "" when there are no items.
        Dim cpuSerial As String = ""
        Dim objWmi As [Object] = GetObject("winmgmts:\\.\root\cimv2")
        Dim objItems As [Object] = objWmi.ExecQuery("SELECT * FROM Win32_Processor")
        Dim item As [Object]
        For Each item2 As Object In objItems
            item = item2
            If Not [String].IsNullOrEmpty(item.ToString()) Then
                cpuSerial = item.ProcessorId.ToString()
                Exit For
            End If


        Next
        Return cpuSerial
    End Function

    ''' <summary>
    ''' Starts the CPU query in the background, reads the IP on the UI thread, then shows the stored
    ''' key.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Task.Run(Sub()
                     CPUid = 获取Cpu序列号()

                 End Sub)
        IP = 获取内网Ip()
        Dim regValue As String = ReadRegistryValue("Software\MyApp")
        ' Shows an empty message box until a successful payment has stored a key.
        MessageBox.Show(regValue)

    End Sub
    ''' <summary>
    ''' Returns the first non-empty address of the first IP-enabled adapter in WMI order, whether it
    ''' is IPv4 or IPv6, and "" when there is none.
    ''' </summary>
    Public Function 获取内网Ip() As String
        Dim strIpAddress As String = ""
        ''指定参加查询的命名空间为root/cimv2  
        Dim objWmi As Object = GetObject("winmgmts:\\.\root\cimv2")
        ''指定要查询的具体信息  
        Dim objItems As Object = objWmi.ExecQuery("Select * From Win32_NetworkAdapterConfiguration Where IPEnabled = True")
        '遍历查询结果对象的全部实例  
        For Each item As Object In objItems

            ' IPAddress is an array per adapter and can hold several addresses.
            For Each address As Object In item.IPAddress
                If address <> "" Then
                    strIpAddress = address
                    Return strIpAddress
                End If
            Next

        Next
        Return strIpAddress
    End Function
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Runs the WMI query on the UI thread, so the form stops responding until it returns.
        TextBox3.Text = 获取Cpu序列号()
    End Sub

    ''' <summary>
    ''' Every property is a String; Json.NET turns numeric JSON values such as code, pid and status
    ''' into their text form. Key is filled only by the ResultUrl reply.
    ''' </summary>
    Public Class MyResult
        '        {"code":1,"msg":"数据请求成功","out_trade_no":"1700316948652531200","type":"wxpay","pid":1004,"addtime":"2024-03-16 16:29:14","endtime":"2024-03-16 16:44:14","name":"\u5fae\u4fe1\u6253\u8d5e","money":"10.00","param":"\u9884\u7559\u53c2\u6570","buyer":"\u8d2d\u4e70\u8005","payurl":null,"status":0,"trade_no":null,"qrcode":"https:\/\/wx.tenpay.com\/f2f?t=2700356823704856064&f=pc"}

        Public Property code As String
        Public Property Key As String
        Public Property msg As String
        Public Property out_trade_no As String
        Public Property type As String
        Public Property pid As String
        Public Property addtime As String
        Public Property endtime As String
        Public Property name As String
        Public Property money As String
        Public Property param As String
        Public Property buyer As String
        Public Property payurl As String
        Public Property status As String
        Public Property trade_no As String
        Public Property qrcode As String
    End Class

    ''' <summary>
    ''' Request body for both endpoints. With no JsonProperty attributes, the JSON keys are the
    ''' property names exactly, Chinese names included, so renaming a property changes the wire
    ''' format.
    ''' </summary>
    Public Class MyPayinfo

        Public Property CPUID As String
        Public Property 商品金额 As String
        Public Property 用户IP地址 As String
        Public Property 设备类型 As String
        Public Property 商品名称 As String
        Public Property 支付方式 As String
        Public Property 商户订单号 As String
        Public Property 异步通知地址 As String
        Public Property 跳转通知地址 As String
        ''' <summary>
        ''' No code here sets the signature fields, so they are always sent as null.
        ''' </summary>
        Public Property 签名字符串 As String
        Public Property 签名类型 As String


    End Class
End Class

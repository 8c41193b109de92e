' Stand-in for the payment gateway that ePayNET's PayHelper talks to (mapi.php: request a payment; api.php?act=order,
' orders, settle: queries). It serves HTTP on 127.0.0.1 for one merchant, checks merchant id, key and the MD5 signature
' as PayHelper builds them and keeps the orders it is given. A billing stand-in: every order stays unpaid; only a
' test's own call of MarkPaid sets one paid. Run as a program: PayGateway.exe 127.0.0.1:PORT MERCHANT_ID MERCHANT_KEY
Imports System.Net
Imports Newtonsoft.Json

Public Class Gateway
    Implements IDisposable

    Public Class Order
        Public Property trade_no As String
        Public Property out_trade_no As String
        Public Property type As String
        Public Property pid As Integer
        Public Property addtime As String
        Public Property endtime As String
        Public Property name As String
        Public Property money As String
        Public Property param As String
        Public Property status As Integer
    End Class

    Private ReadOnly listener As New HttpListener()
    Private ReadOnly orders As New List(Of Order)
    Private ReadOnly address, merchantKey As String
    Private ReadOnly merchantId As Integer

    Public Sub New(address As String, merchantId As Integer, merchantKey As String)
        Me.address = address
        Me.merchantId = merchantId
        Me.merchantKey = merchantKey
        listener.Prefixes.Add($"http://{address}/")
        listener.Start()
        listener.BeginGetContext(AddressOf Accept, Nothing)
    End Sub

    Private Sub Accept(result As IAsyncResult)
        Try
            Dim context = listener.EndGetContext(result)
            listener.BeginGetContext(AddressOf Accept, Nothing)
            Answer(context)
        Catch ex As Exception When Not listener.IsListening
        End Try
    End Sub

    ''' <summary>Marks an order paid, as the gateway would on the buyer's payment; only tests call it.</summary>
    Public Sub MarkPaid(trade_no As String)
        SyncLock orders
            orders.First(Function(o) o.trade_no = trade_no).status = 1
        End SyncLock
    End Sub

    Private Sub Answer(context As HttpListenerContext)
        Dim fields As New Specialized.NameValueCollection(context.Request.QueryString)
        Using reader As New IO.StreamReader(context.Request.InputStream)
            For Each pair In reader.ReadToEnd().Split({"&"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim kv = pair.Split({"="c}, 2)
                fields(Uri.UnescapeDataString(kv(0))) = Uri.UnescapeDataString(If(kv.ElementAtOrDefault(1), ""))
            Next
        End Using
        Dim reply As Object
        SyncLock orders
            reply = Handle(context.Request.Url.AbsolutePath, fields)
        End SyncLock
        Dim bytes = Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(reply))
        context.Response.ContentType = "application/json; charset=utf-8"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    Private Function Handle(path As String, fields As Specialized.NameValueCollection) As Object
        If fields("pid") <> merchantId.ToString() Then Return Refusal("商户不存在")
        If path = "/mapi.php" Then
            Dim signed = String.Join("&", fields.AllKeys.Where(Function(k) k <> "sign" AndAlso k <> "sign_type" AndAlso fields(k) <> "").
                                     OrderBy(Function(k) k, StringComparer.Ordinal).Select(Function(k) k & "=" & fields(k)))
            If fields("sign") <> Md5(signed & merchantKey) Then Return Refusal("签名校验失败")
            Dim order As New Order With {.trade_no = Now.ToString("yyyyMMddHHmmss") & (orders.Count + 1).ToString("D5"),
                .out_trade_no = fields("out_trade_no"), .type = fields("type"),
                .pid = merchantId, .addtime = Now.ToString("yyyy-MM-dd HH:mm:ss"), .name = fields("name"),
                .money = fields("money"), .param = fields("param")}
            orders.Add(order)
            Return New With {.code = 1, .msg = "下单成功", order.trade_no, .qrcode = $"http://{address}/pay?trade_no={order.trade_no}"}
        End If
        If path <> "/api.php" Then Return Refusal("接口不存在")
        If fields("key") <> merchantKey Then Return Refusal("KEY校验失败")
        Select Case fields("act")
            Case "order"
                Dim order = orders.FirstOrDefault(Function(o) o.trade_no = fields("trade_no"))
                If order Is Nothing Then Return Refusal("订单号不存在")
                Dim reply = Linq.JObject.FromObject(order)
                reply.AddFirst(New Linq.JProperty("msg", "查询订单号成功"))
                reply.AddFirst(New Linq.JProperty("code", 1))
                Return reply
            Case "orders"
                Dim limit = CInt(If(fields("limit"), "20")), page = CInt(If(fields("page"), "1"))
                Return New With {.code = 1, .msg = "查询结果记录成功", .data = orders.Skip((page - 1) * limit).Take(limit).ToList()}
            Case "settle"
                Dim paid = orders.Where(Function(o) o.status = 1).ToList()
                Dim data = If(paid.Any(), {New With {.money = paid.Sum(Function(o) Decimal.Parse(o.money, Globalization.CultureInfo.InvariantCulture)).ToString("0.00", Globalization.CultureInfo.InvariantCulture), .orders = paid.Count}}, {})
                Return New With {.code = 1, .msg = "查询结算记录成功", .data = data}
        End Select
        Return Refusal("接口不存在")
    End Function

    Private Shared Function Refusal(msg As String) As Object
        Return New With {.code = -1, .msg = msg}
    End Function

    Private Shared Function Md5(signed As String) As String
        Using hash = System.Security.Cryptography.MD5.Create()
            Return String.Concat(hash.ComputeHash(Text.Encoding.UTF8.GetBytes(signed)).Select(Function(b) b.ToString("x2")))
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class

Module Program
    Sub Main(args As String())
        Dim gateway As New Gateway(args(0), CInt(args(1)), args(2))
        Console.WriteLine($"payment gateway stand-in on http://{args(0)}/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module

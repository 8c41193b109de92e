' Stand-in for the payment server Testapi's Form1 buys its licence key from (its settings Payurl: /zhifu, ResultUrl:
' /PayResult). It serves HTTP on 127.0.0.1: /zhifu creates an order and answers with a pay link for it as qrcode;
' /PayResult answers that order's state. A billing stand-in: every order stays unpaid and has no key; only a test's own
' call of MarkPaid sets one paid. Run as a program: PayServer.exe 127.0.0.1:PORT
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class PayServer
    Implements IDisposable

    Private Class Order
        Public out_trade_no, type, money, Key As String
        Public status As Integer
    End Class

    Private ReadOnly listener As New HttpListener()
    Private ReadOnly orders As New Dictionary(Of String, Order)
    Private ReadOnly address As String

    ''' <summary>Raised with the trade_no of each order /zhifu creates, before it answers.</summary>
    Public Event OrderCreated(trade_no As String)

    Public Sub New(address As String)
        Me.address = address
        listener.Prefixes.Add($"http://{address}/")
        listener.Start()
        listener.BeginGetContext(AddressOf Accept, Nothing)
    End Sub

    ''' <summary>Marks an order paid, as the server would on the buyer's payment, and gives it a key; only tests call it.</summary>
    Public Function MarkPaid(trade_no As String) As String
        SyncLock orders
            orders(trade_no).status = 1
            orders(trade_no).Key = Guid.NewGuid().ToString("N").ToUpperInvariant()
            Return orders(trade_no).Key
        End SyncLock
    End Function

    Private Sub Accept(result As IAsyncResult)
        Try
            Dim context = listener.EndGetContext(result)
            listener.BeginGetContext(AddressOf Accept, Nothing)
            Dim payinfo As JObject
            Using reader As New IO.StreamReader(context.Request.InputStream)
                Dim body = reader.ReadToEnd()
                payinfo = JObject.Parse(If(body = "", "{}", body))
            End Using
            Dim bytes = Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(Answer(context.Request.Url.AbsolutePath, payinfo)))
            context.Response.ContentType = "application/json; charset=utf-8"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Catch ex As Exception When Not listener.IsListening
        End Try
    End Sub

    Private Function Answer(path As String, payinfo As JObject) As Object
        Dim tradeNo As String
        If path = "/zhifu" Then
            Dim order As New Order With {.out_trade_no = CStr(payinfo("商户订单号")), .type = If(CStr(payinfo("支付方式")), "wxpay"),
                                         .money = If(CStr(payinfo("商品金额")), "1.00")}
            SyncLock orders
                tradeNo = Now.ToString("yyyyMMddHHmmss") & (orders.Count + 1).ToString("D5")
                orders(tradeNo) = order
            End SyncLock
            RaiseEvent OrderCreated(tradeNo)
            Return New With {.code = 1, .msg = "下单成功", .trade_no = tradeNo, order.out_trade_no, order.type, order.money,
                             .qrcode = $"http://{address}/pay?trade_no={tradeNo}", .status = 0}
        End If
        tradeNo = If(CStr(payinfo("商户订单号")), "")
        SyncLock orders
            Dim order As Order = Nothing
            If path <> "/PayResult" OrElse Not orders.TryGetValue(tradeNo, order) Then Return New With {.code = 0, .msg = "订单不存在"}
            Return New With {.code = 1, .msg = If(order.status = 1, "支付成功", "未支付"), .trade_no = tradeNo, order.status, order.Key}
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class

Module Program
    Sub Main(args As String())
        Dim server As New PayServer(args(0))
        Console.WriteLine($"payment server stand-in on http://{args(0)}/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module

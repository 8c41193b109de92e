Imports ePayNET
Imports Newtonsoft.Json.Linq

''' <summary>
''' Each test starts its own gateway on the same fixed port with merchant 1004 and key "KEY", and
''' the Using block disposes it so the next test can bind that port again.
''' </summary>
Public Class PayHelperTests
    Private Const Address As String = "127.0.0.1:18942"

    ''' <summary>
    ''' Pay gives every order a fresh 32-hex-digit trade number (Guid "N" format) so repeated calls
    ''' never collide, then blocks on the task's Result and parses the JSON answer.
    ''' </summary>
    Private Shared Function Pay(helper As PayHelper, money As String) As JObject
        Return JObject.Parse(helper.RequestPay(New PayHelper.PayInfo With {.out_trade_no = Guid.NewGuid().ToString("N"), .money = money}).Result)
    End Function

    <Fact>
    Public Sub RequestPay_is_accepted_with_the_merchant_key_and_refused_with_a_wrong_one()
        Using New PayGateway.Gateway(Address, 1004, "KEY")
            Dim accepted = Pay(New PayHelper(1004, "KEY", $"http://{Address}/"), "1.00")
            Assert.Equal(1, CInt(accepted("code")))
            ' The QR code text carries the gateway's trade number, which ties the two fields of
            ' one answer together.
            Assert.Contains(CStr(accepted("trade_no")), CStr(accepted("qrcode")))
            ' Same merchant id but a different key: the gateway refuses the signed request with
            ' code -1 instead of creating an order.
            Assert.Equal(-1, CInt(Pay(New PayHelper(1004, "WRONG", $"http://{Address}/"), "1.00")("code")))
        End Using
    End Sub

    <Fact>
    Public Sub QueryOrder_returns_the_requested_order_unpaid()
        Using New PayGateway.Gateway(Address, 1004, "KEY")
            Dim helper As New PayHelper(1004, "KEY", $"http://{Address}/")
            Dim tradeNo = CStr(Pay(helper, "2.50")("trade_no"))
            Dim order = JObject.Parse(helper.QueryOrder(tradeNo).Result)
            Assert.Equal(1, CInt(order("code")))
            Assert.Equal(tradeNo, CStr(order("trade_no")))
            Assert.Equal("2.50", CStr(order("money")))
            Assert.Equal(0, CInt(order("status")))
        End Using
    End Sub

    <Fact>
    Public Sub QueryOrders_pages_with_a_limit_outside_0_to_50_taken_as_20()
        Using New PayGateway.Gateway(Address, 1004, "KEY")
            Dim helper As New PayHelper(1004, "KEY", $"http://{Address}/")
            ' Twenty-two orders are one more page's worth than the default limit of 20, so the
            ' page boundary and the second page can be checked.
            Dim tradeNos = Enumerable.Range(1, 22).Select(Function(i) CStr(Pay(helper, "1.00")("trade_no"))).ToList()
            Dim count = Function(json As String) CType(JObject.Parse(json)("data"), JArray).Count
            Assert.Equal(20, count(helper.QueryOrders(51).Result))
            Assert.Equal(20, count(helper.QueryOrders(-1).Result))
            ' Limit 50 on page 1 returns all 22 orders while limit 20 returns 20, so the
            ' difference of 2 shows that 50 is still inside the accepted range.
            Assert.Equal(2, count(helper.QueryOrders(50, 1).Result) - count(helper.QueryOrders(20).Result))
            ' Page 2 with limit 20 holds the 21st and 22nd orders; element 1 matching tradeNos(21)
            ' shows pages follow creation order.
            Assert.Equal(tradeNos(21), CStr(JObject.Parse(helper.QueryOrders(20, 2).Result)("data")(1)("trade_no")))
        End Using
    End Sub

    <Fact>
    Public Sub Settle_sums_the_paid_orders()
        Using gateway As New PayGateway.Gateway(Address, 1004, "KEY")
            Dim helper As New PayHelper(1004, "KEY", $"http://{Address}/")
            Pay(helper, "1.00")
            ' An order that was only created counts for nothing, so settle answers with an empty
            ' data array.
            Assert.Empty(JObject.Parse(helper.settle().Result)("data"))
            ' MarkPaid sets the order paid on the gateway side, so the settle list now holds just
            ' the 2.50 order.
            gateway.MarkPaid(CStr(Pay(helper, "2.50")("trade_no")))
            Assert.Equal("2.50", CStr(JObject.Parse(helper.settle().Result)("data")(0)("money")))
        End Using
    End Sub

    <Fact>
    Public Sub VerifyNotify_accepts_a_correct_sign_and_refuses_a_tampered_notification()
        Dim helper As New PayHelper(1004, "K")
        ' md5 gives the lowercase hex digest of the UTF-8 bytes, the form verifyNotify compares
        ' against.
        Dim md5 = Function(s As String) String.Concat(Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(s)).Select(Function(b) b.ToString("x2")))
        ' The sign covers only a and b, sorted by key and joined as "a=1&b=2" with the key
        ' appended directly, so sign and sign_type themselves stay out of the signed text.
        Dim signLast As New Dictionary(Of String, String) From {{"a", "1"}, {"b", "2"}, {"sign", md5("a=1&b=2K")}, {"sign_type", "MD5"}}
        Assert.True(helper.verifyNotify(signLast))
        ' Here sign sits between the other keys; it is still excluded, and the text is
        ' "money=1.00&trade_no=7" followed by the key.
        Assert.True(helper.verifyNotify(New Dictionary(Of String, String) From {{"money", "1.00"}, {"sign", md5("money=1.00&trade_no=7K")}, {"trade_no", "7"}}))
        ' Changing a value after signing makes the recomputed digest differ from the stored sign.
        signLast("b") = "3"
        Assert.False(helper.verifyNotify(signLast))
    End Sub

    <Fact>
    Public Sub VerifyNotify_leaves_an_empty_field_out_of_the_signed_text_as_RequestPay_does()
        Dim sign = String.Concat(Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes("money=1.00K")).Select(Function(b) b.ToString("x2")))
        ' The empty param field is dropped, so the only signed text is "money=1.00K".
        Assert.True(New PayHelper(1004, "K").verifyNotify(New Dictionary(Of String, String) From {{"money", "1.00"}, {"param", ""}, {"sign", sign}}))
    End Sub
End Class

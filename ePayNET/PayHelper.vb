' Builds MD5-signed requests for a payment gateway and checks the signatures on its notifications.
' RequestPay turns a PayInfo into form fields, signs them and posts them, while verifyNotify
' rebuilds the same signature from incoming fields and compares it. The query and settle calls
' send the merchant id and key as URL parameters on GETs. All calls share one HttpClient and the
' merchant credentials fixed at construction, and every call returns the gateway's raw response
' text or an error string.
Imports System.Net.Http
Imports System.Reflection

Public Class PayHelper

    Private Const PayUrl As String = "mapi.php"
    ''' <summary>
    ''' The query paths already hold their act parameter and end in "&amp;", so callers append
    ''' further parameters directly.
    ''' </summary>
    Private Const QueryUrl As String = "api.php?act=order&"
    Private Const QuerysUrl As String = "api.php?act=orders&"
    Private Const SettleUrl As String = "api.php?act=settle&"

    Private ReadOnly HC As HttpClient

    Public ReadOnly Property MerchantId As Integer

    Public ReadOnly Property MerchantKey As String

    ''' <summary>
    ''' The gateway URL should end in "/": relative paths resolve against BaseAddress, and without
    ''' the slash its last segment would be replaced.
    ''' </summary>
    Public Sub New(id As Integer, key As String, Optional gatewayUrl As String = "https://pay.paygateway.example/")
        MerchantId = id
        MerchantKey = key
        HC = New HttpClient() With {.BaseAddress = New Uri(gatewayUrl)}
    End Sub

    ''' <summary>
    ''' Hashes the UTF-8 bytes and returns 32 lowercase hex characters, the form compared against
    ''' the "sign" field.
    ''' </summary>
    Private Function GetMd5Hash(input As String) As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Dim InputBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(input)
            Dim HashBytes As Byte() = md5.ComputeHash(InputBytes)
            Dim sBuilder As New System.Text.StringBuilder()
            For i As Integer = 0 To HashBytes.Length - 1
                sBuilder.Append(HashBytes(i).ToString("x2"))
            Next
            Return sBuilder.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Rebuilds the signature from the notification: keys sorted by name, sign, sign_type and empty
    ''' values left out as RequestPay does, and the merchant key appended with no separator. For
    ''' example, {a=1, b=2} with key K hashes "a=1&amp;b=2K".
    ''' </summary>
    Public Function verifyNotify(param As Dictionary(Of String, String)) As Boolean
        Dim keys = param.Keys
        Dim sortedkeys As String() = (From name In keys Order By name).ToArray()
        Dim bodyBuilder As New System.Text.StringBuilder()
        For i As Integer = 0 To sortedkeys.Length - 1
            Dim key As String = sortedkeys(i)
            ' Every sorted key exists in param, so reading param(key) here cannot fail even though
            ' Or evaluates all three tests.
            If key = "sign" Or key = "sign_type" Or String.IsNullOrEmpty(param(key)) Then
                Continue For
            End If
            If bodyBuilder.Length > 0 Then
                bodyBuilder.Append("&")
            End If
            bodyBuilder.Append(key + "=" + param(key))
        Next
        bodyBuilder.Append(MerchantKey)
        Dim sign As String = GetMd5Hash(bodyBuilder.ToString())
        ' A missing "sign" field yields False rather than an exception.
        If param.ContainsKey("sign") AndAlso param("sign") = sign Then
            Return True
        End If
        Return False
    End Function

    Public Class PayInfo
        Public Property pid As Integer = 0
        Public Property type As String = "wxpay"
        Public Property out_trade_no As String
        Public Property notify_url As String
        Public Property return_url As String
        Public Property name As String = "VIP会员"
        Public Property money As String = "1.00"
        Public Property clientip As String = "192.168.1.1"
        Public Property device As String = "pc"
        Public Property param As String
    End Class

    ''' <summary>
    ''' 发起支付请求
    ''' </summary>
    ''' <param name="payInfo"></param>
    ''' <returns>返回支付接口的响应内容</returns>
    Public Async Function RequestPay(payInfo As PayInfo) As Task(Of String)
        ' The merchant id always overwrites any pid the caller set, and as an Integer it is never
        ' empty, so it is always signed.
        payInfo.pid = MerchantId
        Dim param = New Dictionary(Of String, String)
        ' Null or empty properties are left out of both the signature and the body, which is the
        ' rule verifyNotify applies to notifications.
        For Each prop As System.Reflection.PropertyInfo In GetType(PayInfo).GetProperties
            Dim val = prop.GetValue(payInfo)?.ToString()
            If Not String.IsNullOrEmpty(val) Then
                param(prop.Name) = val
            End If
        Next
        Dim keys = param.Keys
        Dim sortedkeys As String() = (From name In keys Order By name).ToArray()
        Dim bodyBuilder As New System.Text.StringBuilder()
        For i As Integer = 0 To sortedkeys.Length - 1
            Dim key As String = sortedkeys(i)
            bodyBuilder.Append(key + "=" + param(key))
            If i < sortedkeys.Length - 1 Then
                bodyBuilder.Append("&")
            End If
        Next
        bodyBuilder.Append(MerchantKey)
        Dim sign As String = GetMd5Hash(bodyBuilder.ToString())
        param("sign") = sign
        param("sign_type") = "MD5"
        ' The signature covers the unescaped values, while the body escapes them. Sign and
        ' sign_type come last because they were added after the property fields.
        Dim requestBody As String = String.Join("&", param.Select(Function(kv) kv.Key + "=" + Uri.EscapeDataString(kv.Value)))
        Dim httpContent = New StringContent(requestBody, System.Text.Encoding.UTF8, "application/x-www-form-urlencoded")
        Try
            ' A non-success status becomes an HttpRequestException and is returned as text, so
            ' callers must check for the "pay error:" prefix. Other exceptions, such as a timeout
            ' cancellation, still propagate.
            Dim response = Await HC.PostAsync(PayUrl, httpContent)
            response.EnsureSuccessStatusCode()
            Return Await response.Content.ReadAsStringAsync()
        Catch ex As System.Net.Http.HttpRequestException
            Return $"pay error: {ex.Message}"
        End Try
    End Function

    ''' <summary>
    ''' 查询订单
    ''' </summary>
    ''' <param name="trade_no"></param>
    ''' <returns>返回订单查询结果</returns>
    Public Async Function QueryOrder(trade_no As String) As Task(Of String)
        Try
            Dim url = $"{QueryUrl}pid={MerchantId}&key={MerchantKey}&trade_no={trade_no}"
            Dim response = Await HC.GetAsync(url)
            response.EnsureSuccessStatusCode()
            Return Await response.Content.ReadAsStringAsync()
        Catch ex As HttpRequestException
            Return $"query error: {ex.Message}"
        End Try

    End Function

    Public Async Function QueryOrders(Optional limit As Integer = 20, Optional page As Integer = 1) As Task(Of String)
        ' Limits above 50 or below 0 fall back to 20, while 0 passes through. For example, limit
        ' 80 is sent as 20. The page value is sent unchecked.
        If limit < 0 OrElse limit > 50 Then
            limit = 20
        End If
        Try
            Dim url = $"{QuerysUrl}pid={MerchantId}&key={MerchantKey}&limit={limit}&page={page}"
            Dim response = Await HC.GetAsync(url)
            response.EnsureSuccessStatusCode()
            Return Await response.Content.ReadAsStringAsync()
        Catch ex As HttpRequestException
            Return $"query error: {ex.Message}"
        End Try
    End Function

    Public Async Function settle() As Task(Of String)
        Try
            ' Settlement sends only the merchant id and key, so it needs no other parameters from
            ' the caller.
            Dim url As String = $"{SettleUrl}pid={MerchantId}&key={MerchantKey}"
            Dim response = Await HC.GetAsync(url)
            response.EnsureSuccessStatusCode()
            Return Await response.Content.ReadAsStringAsync()
        Catch ex As HttpRequestException
            Return $"settle error: {ex.Message}"
        End Try
    End Function


End Class

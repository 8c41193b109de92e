' Stand-in for MSXML's Msxml2.ServerXMLHTTP (a COM component; there is no COM here).
' CreateObject("Msxml2.ServerXMLHTTP") reaches this class through its ProgId. It holds only the members the program's
' TY\TYSJSF时间算法 module calls, and makes a real HTTP request with HttpWebRequest (which uses the proxy setting).
Imports System.Net
Imports System.Runtime.InteropServices

<ProgId("Msxml2.ServerXMLHTTP")>
Public Class ServerXMLHTTP
    Private request As HttpWebRequest
    Private headers As WebHeaderCollection

    Public Sub Open(bstrMethod As String, bstrUrl As String, Optional varAsync As Boolean = False)
        request = CType(WebRequest.Create(bstrUrl), HttpWebRequest)
        request.Method = bstrMethod.ToUpperInvariant()
        headers = Nothing
    End Sub

    ''' <summary>Sends the request and waits for the answer; an HTTP error status is an answer too.</summary>
    Public Sub Send(Optional varBody As Object = Nothing)
        If varBody IsNot Nothing AndAlso CStr(varBody) <> "" Then
            Dim body = Text.Encoding.UTF8.GetBytes(CStr(varBody))
            Using s = request.GetRequestStream()
                s.Write(body, 0, body.Length)
            End Using
        End If
        Dim response As WebResponse
        Try
            response = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response = ex.Response
        End Try
        Using response
            headers = response.Headers
        End Using
    End Sub

    Public Function getResponseHeader(bstrHeader As String) As String
        Return If(headers(bstrHeader), "")
    End Function
End Class

' Stand-in for the licence server query DSB感应 of ZENRILIN's licence dialog (MainForm.2.vb), whose
' server and code are not part of the source. It always refuses: it gives no result, so MainForm
' activates nothing and waits for a key, and the trial days stay as DS单机授权 counts them.
Namespace ZENRILIN
    Partial Public Class DS单机授权
        Friend Shared Function DSB感应(ID As String, 查询 As String, 特征码 As String, 软件名称 As String) As 授权结果
            Return Nothing
        End Function
    End Class
End Namespace

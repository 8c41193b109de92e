' Holds a serializable standalone license record: identifier, key, generation time, allowed days,
' activation flag and display messages. The read-only properties derive the remaining days and the
' shown texts from these fields.
Namespace ZENRILIN
<Serializable()> Class DS单机授权验证
    Sub New()
        Me.软件名称 = DS软件基本名称
    End Sub
    Public ID As String = "", 密钥 As String = ""
    Public _注册消息行 As String = ""
    Friend 已激活 As Boolean = False
    Friend 注册消息 As List(Of String) = {"启动软件后将自动联网注册", ""}.ToList
    Friend 注册消息行 As List(Of String) = {"您尚未授权！", ""}.ToList
    Public 授权生成时间 As Date = Now
    Friend Btn2Text1 As String() = {"请联系管理员", "打开本地文件"}
    Friend Btn2Text2 As String() = {"已生成预授权文件", "更新文件"}

    Public 特征码 As String
    Public 注册写入时间 As Date
    Public ReadOnly Property 剩余天数 As Integer
        Get
            Dim DateIntervalValue As DateInterval = DateInterval.Day
            Dim startDate As Date = 授权生成时间 '是什么时期
            Dim endDate As Date = Now '一样的
            Dim count As Integer
            ' Counts day boundaries crossed from generation to now. With 可用天数 30, a license
            ' generated 10 days ago gives 20, one generated 40 days ago gives 0, and a future
            ' generation time also gives 0.
            count = DateDiff(DateIntervalValue, startDate, endDate)
            If count < 0 Then Return 0
            count = 可用天数 - count
            If count >= 0 Then
                Return count
            Else
                Return 0
            End If
        End Get
    End Property
    Public 可用天数 As Integer
    Public 软件名称 As String

    Friend ReadOnly Property 附加消息行 As String
        Get
            ' The extra line shows only while not activated.
            If Not 已激活 Then Return _注册消息行
            Return ""
        End Get
    End Property

    Friend ReadOnly Property 副标题 As String
        Get
            ' Entry 0 is for the unactivated state and entry 1 for the activated state.
            If 已激活 = False Then Return 注册消息行(0)
            Return 注册消息行(1)
        End Get
    End Property
End Class
End Namespace

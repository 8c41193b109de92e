' Declares the module's option enums and small holder classes that run image fades. Each runner's
' StartRender binds Callback to ApplyScale if it is empty and passes it to 异步循环 with the bounds
' 100 and 0, in descending order for fade-out runners and ascending for the fade-in one. Each
' ApplyScale step builds its own frame object holding a semi-transparent copy of Source. It then
' invokes that frame's Publish on the target control, which hands the image to the target's
' Refresh delegate.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    ''' <summary>
    ''' 所有 is a separate bit (&amp;H10), not the OR of the other three (&amp;HE), so a combined
    ''' value only counts as 所有 when that bit is set explicitly.
    ''' </summary>
    Public Enum 信息类型
        字段 = &H2
        属性 = &H4
        方法 = &H8
        所有 = &H10
    End Enum

    Public Enum 信息开放类型
        公开
        非公开
        所有
    End Enum

    Public Enum 成员类型
        所有
        字段
        属性
    End Enum

    Public Enum 确定取消
        确定
        取消
    End Enum

    Public Enum 选定未选定
        选定
        未选定
    End Enum

    Public Enum 排序顺序
        升序
        降序
    End Enum

    Public Enum 性别
        男
        女
        未知
    End Enum

    Public Enum TextBox输入方式
        不限制
        数字
        数字和点
        英文
        英文和点
        数字和英文
        数字英文和点
    End Enum

    Public Enum 模态返回值
        无
        确定
        取消
        [是]
        否
        重试
        中止
        忽略
    End Enum

    Public Enum 消息框按钮
        确定
        [确定和取消]
        中止和重试和忽略
        是和否和取消
        [是和否]
        重试和取消
    End Enum

    ''' <summary>
    ''' 错误x has the same value &amp;H10 as 手形或停止或错误, so converting 16 back to a name cannot tell
    ''' which one was written.
    ''' </summary>
    Public Enum 消息框图标
        无
        手形或停止或错误 = &H10
        问号 = &H20
        感叹号或警示 = &H30
        普通消息i = &H40
        [错误x] = &H10
    End Enum

    Public Enum 询问对话框按钮
        [是和否]
        [确定和取消]
    End Enum

    Partial Friend NotInheritable Class ImagePresenter
        Public Picture As Image
        Public Host As FadeInImageControlRunner

        ''' <summary>
        ''' Forwards Picture to the ImageReady delegate reached through Host.Context, so Host must
        ''' be set before this is called.
        ''' </summary>
        Friend Sub ShowPicture()
            Host.Context.ImageReady.Invoke(Picture)
        End Sub
    End Class

    Friend NotInheritable Class FadeOutImageControlRunner
        Public Percent As Integer
        Public Source As Image
        Public Target As FadeOutImageControlState
        Public Callback As Action(Of Integer)

        ''' <summary>
        ''' Callback is created only when it is Nothing, so a callback the caller set beforehand
        ''' replaces ApplyScale as the per-step handler.
        ''' </summary>
        Friend Sub StartRender()
            If Callback Is Nothing Then
                Callback = New Action(Of Integer)(AddressOf ApplyScale)
            End If
            异步循环(100, 0, Percent, 0, Callback)
        End Sub

        ''' <summary>
        ''' x is a percentage: x = 40 gives CSng(40 / 100) = 0.4 as the opacity passed to 图像透明度.
        ''' Each step copies Source into a new Bitmap and uses its own ScaledFrame, so each invoked
        ''' delegate carries that step's image. Control.Invoke waits until Publish has run on the
        ''' control's thread.
        ''' </summary>
        Friend Sub ApplyScale(x As Integer)
            Dim frame As New ScaledFrame
            frame.Owner = Me
            frame.Picture = 图像透明度(New Bitmap(Source), CSng(x / 100))
            Target.Display.Invoke(New CompletionHandler(AddressOf frame.Publish))
        End Sub
    End Class

    Friend NotInheritable Class FadeOutImageControlState
        Public Display As Control
        Public Refresh As Action(Of Image)
    End Class

    Friend NotInheritable Class ScaledFrame
        Public Picture As Image
        Public Owner As FadeOutImageControlRunner

        Friend Sub Publish()
            Owner.Target.Refresh.Invoke(Picture)
        End Sub
    End Class

    Friend NotInheritable Class FadeInImageControlIntervalRunner
        Public Percent As Integer
        Public Source As Image
        Public Target As FadeInImageControlIntervalState
        Public Callback As Action(Of Integer)

        Friend Sub StartRender()
            If Callback Is Nothing Then
                Callback = New Action(Of Integer)(AddressOf ApplyScale)
            End If
            异步循环(0, 100, Percent, 0, Callback)
        End Sub

        Friend Sub ApplyScale(x As Integer)
            Dim frame As New ZoomFrame2
            frame.Owner = Me
            frame.Picture = 图像透明度(New Bitmap(Source), CSng(x / 100))
            Target.Display.Invoke(New CompletionHandler(AddressOf frame.Publish))
            ' Opacity acts as the argument to 延时 here. CInt rounds to even, so 12.5 becomes 12,
            ' and a value of 0 skips the call.
            If Target.Opacity <> 0 Then
                延时(CInt(Target.Opacity), False)
            End If
        End Sub
    End Class

    Friend NotInheritable Class FadeInImageControlIntervalState
        Public Display As Control
        Public Refresh As Action(Of Image)
        Public Opacity As Single
    End Class

    Friend NotInheritable Class ZoomFrame2
        Public Picture As Image
        Public Owner As FadeInImageControlIntervalRunner

        Friend Sub Publish()
            Owner.Target.Refresh.Invoke(Picture)
        End Sub
    End Class

    Friend NotInheritable Class FadeOutImageControlIntervalRunner
        Public Percent As Integer
        Public Source As Image
        Public Target As FadeOutImageControlIntervalState
        Public Callback As Action(Of Integer)

        Friend Sub StartRender()
            If Callback Is Nothing Then
                Callback = New Action(Of Integer)(AddressOf ApplyScale)
            End If
            异步循环(100, 0, Percent, 0, Callback)
        End Sub

        Friend Sub ApplyScale(x As Integer)
            Dim frame As New ThumbnailFrame
            frame.Owner = Me
            frame.Picture = 图像透明度(New Bitmap(Source), CSng(x / 100))
            Target.Display.Invoke(New CompletionHandler(AddressOf frame.Publish))
            ' This is the same post-frame call as in the fade-in interval runner: a nonzero
            ' Opacity is rounded by CInt and passed to 延时.
            If Target.Opacity <> 0 Then
                延时(CInt(Target.Opacity), False)
            End If
        End Sub
    End Class

    Friend NotInheritable Class FadeOutImageControlIntervalState
        Public Display As Control
        Public Refresh As Action(Of Image)
        Public Opacity As Single
    End Class

    Friend NotInheritable Class ThumbnailFrame
        Public Picture As Image
        Public Owner As FadeOutImageControlIntervalRunner

        Friend Sub Publish()
            Owner.Target.Refresh.Invoke(Picture)
        End Sub
    End Class

    ''' <summary>
    ''' Members run from the coarsest unit to the finest, so their values rise with precision, from
    ''' 年 = 0 to 毫秒 = 6.
    ''' </summary>
    Public Enum 时间比较精确度
        年
        月
        日
        时
        分
        秒
        毫秒
    End Enum

    Public Enum 枚举输出方式
        名称
        值
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so a default Level of 0 matches no named member.
    ''' </summary>
    Public Enum Level
        Low = 1
        Medium = 2
        High = 3
    End Enum

    ''' <summary>
    ''' Each enum has 13 members in the same order, ending with AUTO and 自动识别, so an integer cast
    ''' maps each member to its counterpart in the other enum.
    ''' </summary>
    Private Enum Trs
        ZH_CN2EN
        ZH_CN2JA
        ZH_CN2KR
        ZH_CN2FR
        ZH_CN2RU
        ZH_CN2SP
        EN2ZH_CN
        JA2ZH_CN
        KR2ZH_CN
        FR2ZH_CN
        RU2ZH_CN
        SP2ZH_CN
        AUTO
    End Enum

    Public Enum 翻译语言
        中文_英语
        中文_日语
        中文_韩语
        中文_法语
        中文_俄语
        中文_西语

        英语_中文
        日语_中文
        韩语_中文
        法语_中文
        俄语_中文
        西语_中文

        自动识别
    End Enum

    Friend NotInheritable Class ColumnNameFilter
        Public ColumnName As String

        ''' <summary>
        ''' Uses VB's = operator, so a Nothing ColumnName matches an empty column name, and case
        ''' sensitivity follows Option Compare.
        ''' </summary>
        Friend Function Matches(x As DataColumn) As Boolean
            Return x.ColumnName = ColumnName
        End Function
    End Class

End Module
End Namespace

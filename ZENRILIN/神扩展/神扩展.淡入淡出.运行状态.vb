Imports System.Drawing
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
Partial Module 神扩展
#Region "渐变图片"

    ''' <summary>
    ''' One step of a timed fade: gets the step's percent, returns the stop condition.
    ''' </summary>
    Friend Delegate Function ProgressCallback(Of T, TResult)(ByVal arg As T) As TResult

    ''' <summary>
    ''' BitmapNotifier2.Dispatch reads Target when it runs, so replacing Target before then changes
    ''' which Completed callback receives the image.
    ''' </summary>
    Friend NotInheritable Class ExportJob
        Public Target As ExportJobState
    End Class

    Friend NotInheritable Class ExportJobState
        Public Completed As Action(Of Bitmap)
    End Class

    ''' <summary>
    ''' FadeInImageCallbackRunner.ApplyStep calls OnImageReady once per step with a newly built
    ''' frame, on whatever thread performs the step.
    ''' </summary>
    Friend NotInheritable Class FadeInImageCallbackState
        Public OnImageReady As Action(Of Image)
    End Class

    Friend NotInheritable Class FadeInImageControlState
        Public Host As Control
        Public ImageReady As Action(Of Image)
    End Class

    Friend NotInheritable Class FadeInImageControlRunner
        Public Steps As Integer
        Public Source As Image
        Public Context As FadeInImageControlState
        Public Callback As Action(Of Integer)

        Friend Sub ProcessLoop()
            ' The step delegate is created on the first call and then reused by later calls.
            If Callback Is Nothing Then
                Callback = New Action(Of Integer)(AddressOf ApplyScale)
            End If
            异步循环(0, 100, Steps, 0, Callback)
        End Sub

        ''' <summary>
        ''' Each step fades its own new Bitmap copy of Source, and x = 37 gives opacity 0.37F. There
        ''' is no pause between steps in this runner.
        ''' </summary>
        Friend Sub ApplyScale(x As Integer)
            Dim frame As New ImagePresenter
            frame.Host = Me
            frame.Picture = 图像透明度(New Bitmap(Source), CSng(x / 100))
            ' Control.Invoke blocks until ShowPicture returns on the host control's thread.
            Context.Host.Invoke(New CompletionHandler(AddressOf frame.ShowPicture))
        End Sub
    End Class
#End Region
End Module
End Namespace

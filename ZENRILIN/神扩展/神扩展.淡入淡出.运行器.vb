' Produces fade animations by repeatedly copying a source image, applying an opacity between 0 and
' 1, and handing each resulting frame to a caller-supplied callback. Each runner class is paired
' with a small options or state class. That class holds the frame callback, an optional pause
' value and, for some runners, a control. Each runner passes its step method to SteppedLoopRunner
' or LoopRunner with the integer bounds 0 and 100. Control-bound runners deliver frames through
' the control's Invoke using a new holder object per step, while the others call the callback
' directly. Callers must fill in the state fields before calling Run or StartFade.
Imports System.Drawing
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
Partial Module 神扩展
#Region "渐变图片"
    Partial Friend NotInheritable Class BitmapNotifier2
        Public Image As Bitmap
        Public Host As ExportJob

        ''' <summary>
        ''' Passes the stored image to the Completed callback reached through Host.Target, so Host
        ''' and that callback must both be set before calling.
        ''' </summary>
        Friend Sub Dispatch()
            Host.Target.Completed.Invoke(Image)
        End Sub
    End Class

    ''' <summary>
    ''' Fade-out runner: the bounds are passed as 100 then 0, the reverse of the fade-in runners.
    ''' </summary>
    Friend NotInheritable Class FadeOutTimedControlRunner
        Public StartValue As Integer
        Public SourceBitmap As Bitmap
        Public Progress As FadeOutTimedControlOptions
        Public FrameCallback As Action(Of Integer)

        Friend Sub Run()
            ' The step delegate is created once and then reused, and a caller that assigns
            ' FrameCallback beforehand replaces OnStep entirely.
            If FrameCallback Is Nothing Then
                FrameCallback = New Action(Of Integer)(AddressOf OnStep)
            End If
            SteppedLoopRunner.Invoke(100, 0, StartValue, 0, FrameCallback, SteppedLoopRunner.RunLoop)
        End Sub

        Friend Sub OnStep(ByVal x As Integer)
            Dim copy As New FrameCopy()
            copy.Owner = Me
            ' x / 100 is floating-point division, so step 37 yields opacity 0.37 rather than 0.
            ' The fader receives a fresh copy instead of SourceBitmap itself.
            copy.Frame = BitmapFader.Invoke(BitmapCopier.Invoke(SourceBitmap, BitmapCopier.NewBitmap), CSng(x / 100), BitmapFader.WithOpacity)
            ' A new FrameCopy per step pins this step's frame, so the delegate marshaled through
            ' the control's Invoke publishes exactly that frame even if later steps have already
            ' run.
            Progress.Host.Invoke(New CompletionHandler(AddressOf copy.PublishFrame))
            ' A zero pause value skips DelayRunner, so frames are produced back to back.
            If Progress.Progress <> 0.0F Then
                DelayRunner.Run(CInt(MathRounder.Invoke(Progress.Progress, MathRounder.Round)), False, DelayRunner.Delay)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Host must be a usable control because every frame is delivered through its Invoke, and
    ''' Progress is used only as the rounded pause value passed to DelayRunner.
    ''' </summary>
    Friend NotInheritable Class FadeOutTimedControlOptions
        Public Host As Control
        Public FrameReady As Action(Of Bitmap)
        Public Progress As Single
    End Class

    Friend NotInheritable Class FrameCopy
        Public Frame As Bitmap
        Public Owner As FadeOutTimedControlRunner

        Friend Sub PublishFrame()
            Owner.Progress.FrameReady.Invoke(Frame)
        End Sub
    End Class

    ''' <summary>
    ''' Fade-in counterpart of the control runner for Image sources. Each step goes through a
    ''' ProgressCallback that also returns the caller's Completed function.
    ''' </summary>
    Friend NotInheritable Class FadeAnimator
        Public Duration As Integer
        Public SourceImage As Image
        Public State As FadeInImageControlTimedState
        Public Steps As ProgressCallback(Of Integer, Func(Of Boolean))
        Public OnStep As Action(Of Integer)

        Friend Sub StartFade()
            If OnStep Is Nothing Then
                OnStep = New Action(Of Integer)(AddressOf ApplyStep)
            End If
            SteppedLoopRunner.Invoke(0, 100, Duration, 0, OnStep, SteppedLoopRunner.RunLoop)
        End Sub

        Friend Sub ApplyStep(ByVal a0 As Integer)
            ' Steps is built lazily around BuildStepCondition, and the Func(Of Boolean) it returns
            ' is discarded here.
            If Steps Is Nothing Then
                Steps = New ProgressCallback(Of Integer, Func(Of Boolean))(AddressOf BuildStepCondition)
            End If
            Steps.Invoke(a0)
        End Sub

        Friend Function BuildStepCondition(ByVal x As Integer) As Func(Of Boolean)
            Dim stepState As New FadeStepState()
            stepState.Fader = Me
            stepState.Frame = ImageFader.Invoke(ImageCopier.Invoke(SourceImage, ImageCopier.NewBitmap), CSng(x / 100), ImageFader.WithOpacity)
            State.Host.Invoke(New CompletionHandler(AddressOf stepState.NotifyFrame))
            If State.Progress <> 0.0F Then
                DelayRunner.Run(CInt(MathRounder.Invoke(State.Progress, MathRounder.Round)), False, DelayRunner.Delay)
            End If
            ' Returns the same Completed delegate on every step, and it is never invoked inside
            ' this class.
            Return State.Completed
        End Function
    End Class

    Friend NotInheritable Class FadeInImageControlTimedState
        Public Host As Control
        Public FrameReady As Action(Of Image)
        Public Progress As Single
        Public Completed As Func(Of Boolean)
    End Class

    Friend NotInheritable Class FadeStepState
        Public Frame As Image
        Public Fader As FadeAnimator

        Friend Sub NotifyFrame()
            Fader.State.FrameReady.Invoke(Frame)
        End Sub
    End Class

    Friend NotInheritable Class FadeInBitmapTimedRunner
        Public StartValue As Integer
        Public SourceImage As Image
        Public State As FadeInBitmapTimedState
        Public Steps As ProgressCallback(Of Integer, Func(Of Boolean))
        Public OnStep As Action(Of Integer)

        Friend Sub Run()
            If OnStep Is Nothing Then
                OnStep = New Action(Of Integer)(AddressOf ApplyStep)
            End If
            SteppedLoopRunner.Invoke(0, 100, StartValue, 0, OnStep, SteppedLoopRunner.RunLoop)
        End Sub

        Friend Sub ApplyStep(ByVal a0 As Integer)
            If Steps Is Nothing Then
                Steps = New ProgressCallback(Of Integer, Func(Of Boolean))(AddressOf BuildStepCondition)
            End If
            Steps.Invoke(a0)
        End Sub

        Friend Function BuildStepCondition(ByVal x As Integer) As Func(Of Boolean)
            Dim frame As Image = ImageFader.Invoke(ImageCopier.Invoke(SourceImage, ImageCopier.NewBitmap), CSng(x / 100), ImageFader.WithOpacity)
            ' Unlike FadeAnimator, the frame is delivered on the calling thread with no control
            ' marshaling, so the callback must handle any UI-thread requirement itself.
            State.FrameReady.Invoke(frame)
            If State.Progress <> 0.0F Then
                DelayRunner.Run(CInt(MathRounder.Invoke(State.Progress, MathRounder.Round)), False, DelayRunner.Delay)
            End If
            Return State.Completed
        End Function
    End Class

    Friend NotInheritable Class FadeInBitmapTimedState
        Public FrameReady As Action(Of Image)
        Public Progress As Single
        Public Completed As Func(Of Boolean)
    End Class
#End Region

    Friend NotInheritable Class FadeInBitmapIntervalRunner
        Public SourceImage As Image
        Public State As FadeInBitmapIntervalState
        Public OnStep As Action(Of Integer)

        Friend Sub Run()
            If OnStep Is Nothing Then
                OnStep = New Action(Of Integer)(AddressOf ApplyScale)
            End If
            ' LoopRunner receives only the 0 and 100 bounds, without the extra numeric arguments
            ' that the stepped runners pass.
            LoopRunner.Invoke(0, 100, OnStep, LoopRunner.RunLoop)
        End Sub

        Friend Sub ApplyScale(ByVal x As Integer)
            Dim frame As Image = ImageFader.Invoke(ImageCopier.Invoke(SourceImage, ImageCopier.NewBitmap), CSng(x / 100), ImageFader.WithOpacity)
            State.FrameReady.Invoke(frame)
            ' Scale plays the same pause role that Progress plays in the other runners.
            If State.Scale <> 0.0F Then
                DelayRunner.Run(CInt(MathRounder.Invoke(State.Scale, MathRounder.Round)), False, DelayRunner.Delay)
            End If
        End Sub
    End Class

    Friend NotInheritable Class FadeInBitmapIntervalState
        Public FrameReady As Action(Of Image)
        Public Scale As Single
    End Class

    Partial Friend NotInheritable Class FadeInImageCallbackRunner
        Public Duration As Integer
        Public SourceImage As Image
        Public State As FadeInImageCallbackState
        Public OnStep As Action(Of Integer)

        Friend Sub Run()
            If OnStep Is Nothing Then
                OnStep = New Action(Of Integer)(AddressOf ApplyStep)
            End If
            SteppedLoopRunner.Invoke(0, 100, Duration, 0, OnStep, SteppedLoopRunner.RunLoop)
        End Sub

        Friend Sub ApplyStep(ByVal x As Integer)
            ' This runner adds no pause of its own between frames, and it reports each frame
            ' through OnImageReady instead of FrameReady.
            Dim frame As Image = ImageFader.Invoke(ImageCopier.Invoke(SourceImage, ImageCopier.NewBitmap), CSng(x / 100), ImageFader.WithOpacity)
            State.OnImageReady.Invoke(frame)
        End Sub
    End Class

End Module
End Namespace

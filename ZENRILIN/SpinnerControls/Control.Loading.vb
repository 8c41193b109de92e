' Shows an animated loading spinner by cutting 18 square frames, stacked top to bottom, out of a
' strip image and showing them in turn as the control's background. At run time, Load starts a
' worker thread that picks the strip and side length from the size setting and asks the UI thread
' to resize the control. It then loops: draw the next frame, sleep for the speed's interval, and
' hand the bitmap to the UI thread to display. In design mode, PreRender draws only a static
' picture instead. Stop and disposal clear the flag that ends the loop, and the designer class
' hides the property names listed in its array.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Threading
Imports SpinnerResources

Namespace SpinnerControls
    <Designer(GetType(SpinnerDesign.SpinnerControlDesigner))> _
    <Description("显示一个Windows7风格的动画Loading图标")> _
    <System.Drawing.ToolboxBitmap(GetType(SpinnerControl), "Loading.bmp")> _
    <Browsable(False)> _
    <System.ComponentModel.ToolboxItem(True)> Friend Class SpinnerControl
        ''' <summary>
        ''' Loop flag read by the worker thread on each pass; Stop and the Disposed handler clear
        ''' it.
        ''' </summary>
        Private _isRunning As Boolean
        ''' <summary>
        ''' Newest frame built by the worker and passed to ShowFrame, which takes it over as
        ''' BackgroundImage.
        ''' </summary>
        Private _bmpBackground As Bitmap
        Private _loadingType As SpinnerSize
        ''' <summary>
        ''' Side length used only for Custom; zero falls back to 12.
        ''' </summary>
        Private _horizontalInterval As Int32
        Private _spinType As SpinnerSpeed

        Public Sub New()
            _isRunning = True
            _bmpBackground = Nothing
            _loadingType = SpinnerSize.Normal16
            _horizontalInterval = 0
            SetSpeed(SpinnerSpeed.Normal)
            InitializeComponent()
        End Sub

        Public Function GetFrameSize() As SpinnerSize
            Return _loadingType
        End Function

        Public Sub SetFrameSize(ByVal b As SpinnerSize)
            _loadingType = b
            ' Redraws the static picture at once. SetCustomSize does not do this, so a new custom
            ' value shows only at the next PreRender or thread start.
            PreRender()
        End Sub

        Public Function GetCustomSize() As Int32
            Return _horizontalInterval
        End Function

        Public Sub SetCustomSize(ByVal b As Int32)
            _horizontalInterval = b
        End Sub

        Public Function GetSpeed() As SpinnerSpeed
            Return _spinType
        End Function

        Public Sub SetSpeed(ByVal b As SpinnerSpeed)
            _spinType = b
        End Sub

        Private Sub Loading_Disposed(ByVal b As Object, ByVal e As EventArgs) Handles Me.Disposed
            _isRunning = False
        End Sub

        Public Sub [Stop]()
            _isRunning = False
            ' Disposing also raises Disposed. After that, the worker's Invoke calls throw, their
            ' errors are swallowed, and the loop ends on the cleared flag.
            Dispose(True)
        End Sub

        Private Sub Loading_Load(ByVal b As Object, ByVal e As EventArgs) Handles Me.Load
            ' This is a process-wide setting for all controls, not only this one.
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
            If DesignMode Then
                PreRender()
                Return
            End If
            ' The thread reads the size and speed once at start, so later setter calls do not
            ' change a running animation.
            Dim newThread As Thread = New Thread(New ThreadStart(AddressOf RunThread))
            newThread.Start()
        End Sub

        ''' <summary>
        ''' 预先渲染一个背景图片
        ''' </summary>
        Private Sub PreRender()
            Try
                Dim bmpSource As Bitmap = Nothing
                Dim frameSize As Int32 = 12
                BackgroundImage = Nothing

                Select Case GetFrameSize()
                    Case SpinnerSize.Normal12
                        frameSize = 12
                        bmpSource = New Bitmap(SpinnerImages.Frame12)
                        Exit Select
                    Case SpinnerSize.Normal16
                        frameSize = 16
                        bmpSource = New Bitmap(SpinnerImages.Frame16)
                        Exit Select
                    Case SpinnerSize.Normal20
                        frameSize = 20
                        bmpSource = New Bitmap(SpinnerImages.Frame20)
                        Exit Select
                    Case SpinnerSize.Normal25
                        frameSize = 25
                        bmpSource = New Bitmap(SpinnerImages.Frame25)
                        Exit Select
                    Case SpinnerSize.Custom
                        ' Custom scales from the 25-pixel strip; for example, a custom size of 0
                        ' gives a 12-pixel control.
                        frameSize = If((GetCustomSize()) = 0, 12, GetCustomSize())
                        bmpSource = New Bitmap(SpinnerImages.Frame25)
                        Exit Select
                End Select

                ' The old limits are cleared first so they cannot clamp the new Size. The control
                ' is then locked to exactly frameSize square.
                MaximumSize = New Size(0, 0)
                MinimumSize = New Size(0, 0)
                Me.Size = New Size(frameSize, frameSize)
                MaximumSize = Me.Size
                MinimumSize = Me.Size

                BackgroundImage = New Bitmap(frameSize, frameSize)

                Using g As Graphics = Graphics.FromImage(BackgroundImage)
                    g.Clip = New Region(New Rectangle(0, 0, frameSize, frameSize))
                    ' Copies the top-left frameSize square of the strip 1:1, without scaling. Any
                    ' failure is swallowed, which can leave no background image.
                    g.DrawImage(bmpSource, New Rectangle(0, 0, frameSize, frameSize), New Rectangle(0, 0, frameSize, frameSize), GraphicsUnit.Pixel)
                End Using
            Catch
            End Try
        End Sub

        Private Sub RunThread()
            Dim frameSize As Int32 = 12
            Dim bmpSource As Bitmap = Nothing
            Select Case GetFrameSize()
                Case SpinnerSize.Normal12
                    frameSize = 12
                    bmpSource = New Bitmap(SpinnerImages.Frame12)
                    Exit Select
                Case SpinnerSize.Normal16
                    frameSize = 16
                    bmpSource = New Bitmap(SpinnerImages.Frame16)
                    Exit Select
                Case SpinnerSize.Normal20
                    frameSize = 20
                    bmpSource = New Bitmap(SpinnerImages.Frame20)
                    Exit Select
                Case SpinnerSize.Normal25
                    frameSize = 25
                    bmpSource = New Bitmap(SpinnerImages.Frame25)
                    Exit Select
                Case SpinnerSize.Custom
                    frameSize = If((GetCustomSize()) = 0, 12, GetCustomSize())
                    bmpSource = New Bitmap(SpinnerImages.Frame25)
                    Exit Select
            End Select

            Try
                ' Resizing must run on the UI thread. If Invoke fails, for example because the
                ' handle is gone, the thread ends before animating.
                Me.Invoke(New Action(Of Int32)(AddressOf ApplyFrameSize), frameSize)
            Catch
                Return
            End Try
            Dim x As Int32 = 0
            Dim interval As Int32 = 0
            ' Milliseconds per frame. At Normal, 18 frames × 50 ms is about 0.9 s per turn; a
            ' value outside the three cases leaves 0.
            Select Case GetSpeed()
                Case SpinnerSpeed.Normal
                    interval = 50
                    Exit Select
                Case SpinnerSpeed.Slow
                    interval = 150
                    Exit Select
                Case SpinnerSpeed.Fast
                    interval = 10
                    Exit Select
            End Select

            ' Each frame is a tsize square. For example, a strip 288 pixels high gives 16, and the
            ' Double result is rounded to the nearest whole number.
            Dim tsize As Int32 = CType((bmpSource.Height / 18), Int32)
            While _isRunning
                Try
                    _bmpBackground = Nothing
                    ' A new bitmap is built on each pass; ShowFrame disposes the one it replaces.
                    _bmpBackground = New Bitmap(frameSize, frameSize)
                    Using g As Graphics = Graphics.FromImage(_bmpBackground)
                        g.Clip = New Region(New Rectangle(0, 0, frameSize, frameSize))
                        ' Frame x starts at row x*tsize and is scaled into a (frameSize-1) square.
                        ' x then wraps from 17 back to 0.
                        g.DrawImage(bmpSource, New Rectangle(0, 0, frameSize - 1, frameSize - 1), New Rectangle(0, x * tsize, tsize, tsize), GraphicsUnit.Pixel)
                        x += 1
                        If x >= 18 Then
                            x = 0
                        End If
                    End Using
                Catch
                End Try
                Thread.Sleep(interval)
                Application.DoEvents()
                Try
                    ' Failures here are ignored, and the loop keeps going until the flag is
                    ' cleared.
                    Me.Invoke(New Action(Of Bitmap)(AddressOf ShowFrame), _bmpBackground)
                Catch
                End Try
            End While
        End Sub

        Private Sub ApplyFrameSize(ByVal frameSize As Int32)
            MaximumSize = New Size(0, 0)
            MinimumSize = New Size(0, 0)
            Me.Size = New Size(frameSize, frameSize)
            MaximumSize = Me.Size
            MinimumSize = Me.Size
        End Sub

        Private Sub ShowFrame(ByVal frame As Bitmap)
            Dim old As Image = BackgroundImage
            BackgroundImage = frame
            ' The identity check keeps the bitmap that was just assigned from being disposed when
            ' the same object arrives twice.
            If old IsNot Nothing AndAlso old IsNot frame Then
                old.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Each Normal member maps to its own strip and side length; Custom takes its side from
        ''' GetCustomSize.
        ''' </summary>
        Public Enum SpinnerSize
            Normal12
            Normal16
            Normal20
            Normal25
            Custom
        End Enum

        ''' <summary>
        ''' Normal, Slow and Fast map to 50, 150 and 10 ms per frame.
        ''' </summary>
        Public Enum SpinnerSpeed
            Normal
            Slow
            Fast
        End Enum

    End Class
End Namespace

Namespace SpinnerDesign
    Friend Class SpinnerControlDesigner
        Inherits ControlDesigner
        ''' <summary>
        ''' Removes each listed name from the property grid's set, then lets the base designer
        ''' finish filtering.
        ''' </summary>
        Protected Overrides Sub PostFilterProperties(ByVal propertyValues As IDictionary)
            For Each m As String In _properties
                propertyValues.Remove(m)
            Next
            MyBase.PostFilterProperties(propertyValues)
        End Sub
        ''' <summary>
        ''' Empty, so no property is removed.
        ''' </summary>
        Private _properties As String() = {}

    End Class
End Namespace

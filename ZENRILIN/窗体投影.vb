' Draws a drop shadow as a separate window behind an owner form. AttachToOwner links the owner and
' hooks its move, resize, close and visibility events. ActivateForm rebuilds a bitmap 66 pixels
' larger than the owner from the shadow resource through 九宫格拼图 and hands it, with an alpha byte,
' to 透明窗体样式显示图像. The event handlers keep the shadow's position, size and visibility in step with
' the owner.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Namespace ZENRILIN
''' <summary>
''' 窗体投影
''' </summary>
Partial Friend Class 窗体投影
    Dim MImage As Object
    ''' <summary>
    ''' Holds the shadow bitmap, which ActivateForm replaces on each rebuild.
    ''' </summary>
    Dim MImage2 As Object = Nothing
    ''' <summary>
    ''' 指定切割的边距
    ''' </summary>
    ReadOnly ImageCutRect As Object = New 图形图像.切割边距(33, 33, 34, 34)
    ''' <summary>
    ''' 透明度
    ''' </summary>
    Dim OpacityValue As Single = 1.0F

    Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub owerFormClosed(sender As Object, e As EventArgs)
        ' Closes the shadow when its owner closes.
        Me.Close()
    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Me.Visible Then
            Me.AllowTransparency = True
        End If
    End Sub

    ''' <summary>
    ''' Returns silently for a null or disposed form. A second call adds the event handlers a second
    ''' time.
    ''' </summary>
    Public Sub AttachToOwner(F As Form, Optional OpacityValue As Single = 1.0!)
        If F Is Nothing Then Exit Sub
        If F.IsDisposed Then Exit Sub
        Me.Owner = F
        ' Expected between 0 and 1, so that 255 times it fits in a byte. For example, 0.5 gives an
        ' alpha of 128.
        Me.OpacityValue = OpacityValue
        AddHandler F.Move, AddressOf owerFormMove
        AddHandler F.Resize, AddressOf owerFormResize
        AddHandler F.Closed, AddressOf owerFormClosed
        AddHandler F.VisibleChanged, AddressOf owerFormVisibleChanged
        Me.Show()
        ActivateForm()
    End Sub

    ''' <summary>
    ''' 激活
    ''' </summary>
    Private Sub ActivateForm()
        Try
            If Me.Owner IsNot Nothing Then
                If Me.Owner.IsDisposed Then Return
                ' An owner of 400x300 gives a 466x366 shadow placed 33 pixels up and left, leaving
                ' a 33-pixel band on each side.
                Me.Size = Me.Owner.Size + New Size(66, 66)
                Me.Location = Me.Owner.Location - CType(New Point(33, 33), Size)
                Me.MImage2 = Nothing
                Me.MImage2 = New Bitmap(Me.Width, Me.Height)
                Using _gp = Graphics.FromImage(CType(MImage2, Image))
                    _gp.Clip = New Region(New Rectangle(0, 0, Me.Width, Me.Height))
                    _gp.DrawImage(图形图像.九宫格拼图(My.Resources.窗体阴影, Me.Size, CType(ImageCutRect, 图形图像.切割边距)), New Rectangle(0, 0, Me.Width, Me.Height), New Rectangle(0, 0, Me.Width, Me.Height), GraphicsUnit.Pixel)
                End Using
                神扩展.神扩展.透明窗体样式显示图像(Me, CType(MImage2, Bitmap), CByte(255 * Me.OpacityValue))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub owerFormMove(sender As Object, e As EventArgs)
        If Me.Owner Is Nothing Then Return
        If Me.Owner.IsDisposed Then Return
        ' Only the position changes, so the bitmap is not rebuilt.
        Me.Location = Me.Owner.Location - CType(New Point(33, 33), Size)
    End Sub

    ''' <summary>
    ''' 父窗体大小改变时
    ''' </summary>
    Private Sub owerFormResize(sender As Object, e As EventArgs)
        If Me.Owner Is Nothing Then Return
        If Me.Owner.IsDisposed Then Return
        Dim screenSize As Size = Screen.GetWorkingArea(Me.Owner.Location).Size
        ' Hides the shadow when the owner covers the screen's working area in both directions.
        If Me.Owner.Width >= screenSize.Width AndAlso Me.Owner.Height >= screenSize.Height Then
            Me.Visible = False
            Return
        End If
        Me.Visible = True
        ' The size changed, so the bitmap must be rebuilt.
        ActivateForm()
    End Sub

    Private Sub owerFormVisibleChanged(sender As Object, e As EventArgs)
        Try
            If Me.Owner IsNot Nothing Then
                If Me.Owner.IsDisposed Then Return
                Me.Visible = Me.Owner.Visible
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace

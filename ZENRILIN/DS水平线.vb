' Draws a horizontal line filled edge to edge with one colour, with its height pinned to a chosen
' thickness. The thickness setter and the Resize handler both force Height back to that thickness.
' The attached designer offers only left, right and move handles, so the line can be stretched in
' width but not in height.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design

Namespace ZENRILIN

<Designer(GetType(CDesigner))>
Friend Class DS水平线

    Private _color As Color = Color.DodgerBlue
    Private _thickness As Integer = 1

    <DefaultValue(GetType(Color), "DodgerBlue")>
    Public Property LineColor() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(1)>
    Public Property LineThickness() As Integer
        Get
            Return _thickness
        End Get
        Set(ByVal value As Integer)
            _thickness = value
            ' Changing Height raises Resize, which sets Height to the same thickness again, so the
            ' two stay in step.
            Me.Height = Me._thickness
        End Set
    End Property

    Private Sub Horizontal_Line_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub Horizontal_Line_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Using brush As New SolidBrush(_color)
            e.Graphics.FillRectangle(brush, New Rectangle(0, 0, Me.Width, Me.Height))
        End Using
    End Sub

    ''' <summary>
    ''' Any height change snaps back to the thickness: with thickness 3, a drag to 20 gives 3 again.
    ''' A zero width or height is left as it is.
    ''' </summary>
    Private Sub Horizontal_Line_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.Width <> 0 Then
            If Me.Height <> 0 Then
                Me.Height = Me._thickness
            End If
        End If
    End Sub


End Class

Public Class CDesigner

    Inherits ControlDesigner

    Overrides ReadOnly Property SelectionRules As SelectionRules
        Get
            Return SelectionRules.LeftSizeable Or SelectionRules.Moveable Or SelectionRules.RightSizeable Or SelectionRules.Visible
        End Get
    End Property

End Class
End Namespace

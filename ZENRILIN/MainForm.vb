' Windows Forms main window whose constructor builds its controls through InitializeComponent and
' whose Dispose releases the held components before base cleanup.
Namespace ZENRILIN
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub New()

        InitializeComponent()

    End Sub

    Friend WithEvents Win7命令按钮3 As Win7命令按钮
    Friend WithEvents Win7命令按钮4 As Win7命令按钮

    Friend LicenseData As Object = Nothing

    Private _components As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Finally makes base disposal run even when either early Exit Sub skips the components.
        Try
            If Not disposing Then
                Exit Sub
            End If
            If _components Is Nothing Then
                Exit Sub
            End If
            _components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private _isReady As Boolean = False
    Private _isInitializing As Boolean = False

    Private _pendingObject As Object = Nothing
    ''' <summary>
    ''' Shared, so one value is seen by every MainForm instance.
    ''' </summary>
    Private Shared _activeInstance As Object

End Class
End Namespace

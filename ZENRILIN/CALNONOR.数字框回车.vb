Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits System.Windows.Forms.UserControl


#Region "透明"
    ''' <summary>
    ''' Passes input straight to ApplyBindings, adding no checks or handling of its own.
    ''' </summary>
    Private Sub ApplyInput(ByVal input As DS数字输入框)
        ApplyBindings(input)
    End Sub

#End Region

End Class
End Namespace

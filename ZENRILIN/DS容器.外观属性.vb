' Members of DS容器 (DS容器.vb) that MainForm's designer sets but no file declares; the container draws
' square corners, a one-pixel border and its gradient from GradientColor, so these only keep the values.
Namespace ZENRILIN
    Partial Friend Class DS容器
        <ComponentModel.Browsable(False)>
        Public ReadOnly Property 圆角 As New 圆角半径
        Public Property 边框宽度 As Single = 1.0!
        Public Property 渐变起始色 As Color = Color.Empty
    End Class
End Namespace

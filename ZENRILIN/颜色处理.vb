Namespace ZENRILIN

    ''' <summary>颜色处理: colour arithmetic the controls' gradients use (DS容器.vb)</summary>
    Public Module 颜色处理

        ''' <summary>R、G、B 各减少 比例 (0-1) 的颜色，透明度不变；0.1 使 (200,100,50) 成为 (180,90,45)</summary>
        Public Function GetDarkerColor(颜色 As Color, 比例 As Single) As Color
            Dim f = 1.0F - Math.Max(0.0F, Math.Min(1.0F, 比例))
            Return Color.FromArgb(颜色.A, CInt(颜色.R * f), CInt(颜色.G * f), CInt(颜色.B * f))
        End Function

    End Module

End Namespace

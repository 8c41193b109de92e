Namespace ZENRILIN
    Partial Public Class 反射

        ''' <summary>an instance of the class 类全名 (case-sensitive) of the library file</summary>
        Public Shared Function 从Dll创建对象(Of T)(DLL文件路径 As String, 类全名 As String) As T
            Return CType(Reflection.Assembly.LoadFrom(DLL文件路径).CreateInstance(类全名), T)
        End Function

        ''' <summary>an instance of the class 类全名 (case-sensitive) of the library image</summary>
        Public Shared Function 从Dll创建对象(Of T)(DLL文件 As Byte(), 类全名 As String) As T
            Return CType(Reflection.Assembly.Load(DLL文件).CreateInstance(类全名), T)
        End Function

    End Class
End Namespace

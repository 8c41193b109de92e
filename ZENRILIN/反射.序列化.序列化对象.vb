' 反射.序列化.序列化对象: the counterpart of 反序列化(Byte()) (反射.序列化.vb), which CalteVia.打包 calls.
Namespace ZENRILIN
    Partial Public Class 反射
        Partial Public Class 序列化

            ''' <summary>
            ''' The object in the binary form 反序列化(Byte()) reads back.
            ''' </summary>
            Public Function 序列化对象(Obj As Object) As Byte()
                Using 流 As New IO.MemoryStream
                    Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(流, Obj)
                    Return 流.ToArray()
                End Using
            End Function

        End Class
    End Class
End Namespace

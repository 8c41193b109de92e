Namespace ZENRILIN

    ''' <summary>标记清空对象时跳过的字段或属性 (反射.ReflectedProperty, 反射.辅助类型.vb)</summary>
    <AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property)>
    Public NotInheritable Class 清空时忽略
        Inherits Attribute
    End Class

End Namespace

Namespace ZENRILIN
    ''' <summary>
    ''' 标记一个扩展方法: 分类、名称、说明、帮助文件和帮助页、作者
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=False)>
    Public NotInheritable Class DSAPI扩展
        Inherits Attribute

        ''' <summary>
        ''' Each field is set once by the constructor and read back through reflection on the marked
        ''' method; AllowMultiple False lets a method carry at most one such set of texts.
        ''' </summary>
        Public ReadOnly 分类 As String
        Public ReadOnly 名称 As String
        Public ReadOnly 说明 As String
        Public ReadOnly 帮助文件 As String
        Public ReadOnly 帮助页 As String
        Public ReadOnly 作者 As String

        ''' <summary>
        ''' Stores the six texts exactly as passed, in parameter order; nothing is checked, so
        ''' Nothing or empty strings are kept as they are.
        ''' </summary>
        Public Sub New(分类 As String, 名称 As String, 说明 As String, 帮助文件 As String, 帮助页 As String, 作者 As String)
            Me.分类 = 分类
            Me.名称 = 名称
            Me.说明 = 说明
            Me.帮助文件 = 帮助文件
            Me.帮助页 = 帮助页
            Me.作者 = 作者
        End Sub
    End Class
End Namespace

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展
        ''' <summary>帮助文件</summary>
        Friend Const DSChm As String = "ZENRILIN.chm"
        ''' <summary>帮助文件内页面地址的前缀</summary>
        Friend Const ChmNameSpace As String = "ms-its:" & DSChm & "::"
    End Module
End Namespace

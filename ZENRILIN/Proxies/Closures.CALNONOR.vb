' Closure classes of CALNONOR and 变量绑定类 that the files name but lack (README "ZENRILIN:
' hidden strings and proxy sites"): the state a method hands to the lambdas it passes on.

Namespace ZENRILIN
    Partial Friend Class CALNONOR

        ''' <summary>Finds the binding of a link editor's variable (CALNONOR.字段编辑.vb).</summary>
        Friend NotInheritable Class LinkEditMatcher
            Public LinkEdit As CT图形图像.彩色文字图像.链接编辑
            Public Sub New(other As LinkEditMatcher)
                If other IsNot Nothing Then LinkEdit = other.LinkEdit
            End Sub
            Friend Function Matches(v As 变量绑定类.Value) As Boolean
                Return v.Name = LinkEdit.Name
            End Function
        End Class

        ''' <summary>Finds the binding of a variable of the text (CALNONOR.显示文本.vb).</summary>
        Friend NotInheritable Class BindingScope
            Public Variable As 变量
            Public Sub New(other As BindingScope)
                If other IsNot Nothing Then Variable = other.Variable
            End Sub
            Friend Function Matches(v As 变量绑定类.Value) As Boolean
                Return v.Name = Variable.名称
            End Function
        End Class

        Partial Public NotInheritable Class 变量绑定类
            ''' <summary>The list-entry tests of AppendObject, Add, AddRawObject and Contains (CALNONOR.变量绑定类.Value.vb), as ValueHolder's.</summary>
            Friend NotInheritable Class InsertHolder
                Public Target As Object
                Friend Function Matches(x As Object) As Boolean
                    Return Object.Equals(x, Target)
                End Function
            End Class

            Friend NotInheritable Class AddObjectHolder
                Public Item As Object
                Friend Function Matches(x As Object) As Boolean
                    Return Object.Equals(x, Item)
                End Function
            End Class

            Friend NotInheritable Class OperandMatcher
                Public Operand As Object
                Friend Function Matches(x As Object) As Boolean
                    Return Object.Equals(x, Operand)
                End Function
            End Class

            Friend NotInheritable Class ContainsHolder
                Public Item As Value
                Friend Function Matches(x As Object) As Boolean
                    Return Object.Equals(x, Item)
                End Function
            End Class
        End Class

    End Class
End Namespace

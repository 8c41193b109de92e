' Lookups of the library's hidden strings (README: "ZENRILIN: hidden strings and proxy sites").
' The string table they read is not part of the source, and the texts stay hidden: every lookup
' gives an empty string, so the callers compile and run, but a job that needs such a text can't
' give its full result.

Friend NotInheritable Class IntConstOps
    Friend Shared ReadOnly Table As Object = Nothing
    Friend Shared ReadOnly Key As Object = Nothing

    Friend Shared Function DecodeString(index As Integer, key As Object) As String
        Return String.Empty
    End Function

    Friend Shared Function GetString(index As Integer) As String
        Return String.Empty
    End Function
End Class

Friend NotInheritable Class SlotHolder107
    Friend Shared ReadOnly Table As Object = Nothing
    Friend Shared ReadOnly Slot01 As Object = Nothing
    Friend Shared ReadOnly Decoder As Object = Nothing

    Friend Shared Function Invoke(index As Integer, table As Object) As String
        Return String.Empty
    End Function

    Friend Shared Function Run(index As Integer, table As Object) As String
        Return String.Empty
    End Function
End Class

Friend NotInheritable Class ResourceTextLookup
    Friend Shared ReadOnly Handler As Object = Nothing
    Friend Shared ReadOnly Slot01 As Object = Nothing

    Friend Shared Function Resolve(index As Integer, table As Object) As String
        Return String.Empty
    End Function

    Friend Shared Function Invoke(index As Integer, table As Object) As String
        Return String.Empty
    End Function
End Class

Friend NotInheritable Class StringResolver
    Friend Shared Function GetString(index As Integer) As String
        Return String.Empty
    End Function
End Class

Friend NotInheritable Class StringTable
    Friend Shared Function GetString(index As Integer) As String
        Return String.Empty
    End Function
End Class

Namespace ZENRILIN.神扩展
    Partial Module 神扩展
        Private ReadOnly HiddenTable As Object = Nothing

        ''' <summary>Hidden string of the module's own table: gives an empty string.</summary>
        Private Function JoinWith加密(index As Integer, table As Object) As String
            Return String.Empty
        End Function
    End Module
End Namespace

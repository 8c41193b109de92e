' Copies a native list of AMMediaType pointers into the array held in MyObj by the MarshalBase
' parent; GetInstance is the factory the runtime calls.
Imports System.Runtime.InteropServices
Imports DirectShowLib

Namespace DiskIdentity.Marshaling
    Friend Class AmMediaTypeArrayMarshaler
        Inherits MarshalBase


        Public Sub New(ByVal paramType As String)
            MyBase.New(paramType)
        End Sub


        ' Convert native data to a managed object
        Public Overrides Function MarshalNativeToManaged(ByVal pNativeData As IntPtr) As Object
            Dim mArray() As AMMediaType
            Dim i As Integer
            Dim item As IntPtr


            ' The array in MyObj must match the native list's length; its slots are filled in
            ' place and the function returns Nothing.
            mArray = TryCast(MyObj, AMMediaType())


            ' Loop around the array filling in the pointers
            For i = 0 To mArray.Length - 1
                ' Element i lies at byte offset i * IntPtr.Size; a null pointer leaves Nothing in
                ' that slot.
                item = Marshal.ReadIntPtr(pNativeData, i * IntPtr.Size)
                If item <> IntPtr.Zero Then
                    mArray(i) = CType(Marshal.PtrToStructure(item, GetType(AMMediaType)), AMMediaType)
                Else
                    mArray(i) = Nothing
                End If
            Next


            Return Nothing
        End Function


        Public Overrides Function GetNativeDataSize() As Integer
            Dim i As Integer
            Dim iRet As Integer


            i = CType(MyObj, Array).Length
            ' One pointer per element, so 3 entries need 24 bytes on 64-bit.
            iRet = i * IntPtr.Size


            Return iRet
        End Function


        Public Shared Function GetInstance(ByVal pstrCookie As String) As ICustomMarshaler
            Return New AmMediaTypeArrayMarshaler(pstrCookie)
        End Function


    End Class
End Namespace

Imports System.Runtime.InteropServices

Namespace DiskIdentity.Marshaling
    ''' <summary>
    ''' Base of the custom marshalers: keeps the managed object (MyObj) that the native data is
    ''' copied back into, and allocates GetNativeDataSize bytes of native memory for the call.
    ''' </summary>
    Friend MustInherit Class MarshalBase
        Implements ICustomMarshaler

        ''' <summary>
        ''' MarshalManagedToNative sets MyObj and MarshalNativeToManaged returns it unchanged, so no
        ''' native bytes are read back into it here; CleanUpManagedData sets it to Nothing.
        ''' </summary>
        Protected MyObj As Object
        Protected ReadOnly Cookie As String

        ''' <summary>
        ''' The cookie string given at creation is kept read-only for subclasses.
        ''' </summary>
        Public Sub New(ByVal cookie As String)
            Me.Cookie = cookie
        End Sub

        ''' <summary>
        ''' Allocates GetNativeDataSize bytes of COM task memory and zeroes them one byte at a time.
        ''' With the base size this is IntPtr.Size, for example 8 bytes in a 64-bit process.
        ''' CleanUpNativeData frees the block.
        ''' </summary>
        Public Overridable Function MarshalManagedToNative(ByVal managedObj As Object) As IntPtr Implements ICustomMarshaler.MarshalManagedToNative
            MyObj = managedObj
            Dim size = GetNativeDataSize()
            Dim p = Marshal.AllocCoTaskMem(size)
            For i = 0 To size - 1
                Marshal.WriteByte(p, i, 0)
            Next
            Return p
        End Function

        Public Overridable Function MarshalNativeToManaged(ByVal pNativeData As IntPtr) As Object Implements ICustomMarshaler.MarshalNativeToManaged
            Return MyObj
        End Function

        ''' <summary>
        ''' The zero check skips the free when the pointer is null.
        ''' </summary>
        Public Overridable Sub CleanUpNativeData(ByVal pNativeData As IntPtr) Implements ICustomMarshaler.CleanUpNativeData
            If pNativeData <> IntPtr.Zero Then Marshal.FreeCoTaskMem(pNativeData)
        End Sub

        Public Overridable Sub CleanUpManagedData(ByVal managedObj As Object) Implements ICustomMarshaler.CleanUpManagedData
            MyObj = Nothing
        End Sub

        ''' <summary>
        ''' Subclasses override this with the size of their native layout, and the allocation above
        ''' follows it.
        ''' </summary>
        Public Overridable Function GetNativeDataSize() As Integer Implements ICustomMarshaler.GetNativeDataSize
            Return IntPtr.Size
        End Function
    End Class
End Namespace

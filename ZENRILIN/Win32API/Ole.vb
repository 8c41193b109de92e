' Exposes ole32 calls that start and end OLE on the calling thread and free memory from the COM
' task allocator.
Namespace ZENRILIN.Win32API
Public MustInherit Class Ole
    Protected Sub New()

    End Sub

    ' Methods
    <System.Runtime.InteropServices.DllImport("ole32")>
    Public Shared Function OleInitialize(vbNullString As IntPtr) As Integer
    End Function

    <System.Runtime.InteropServices.DllImport("ole32")>
    Public Shared Sub CoTaskMemFree(hMem As IntPtr)
    End Sub

    ''' <summary>
    ''' Each successful OleInitialize call needs one matching call here, made on the same thread.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("ole32")>
    Public Shared Sub OleUninitialize()
    End Sub

End Class
End Namespace

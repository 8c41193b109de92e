' Stand-in for DirectShowLib's AMMediaType (the DirectShow AM_MEDIA_TYPE structure), which no served package
' has. Compiled into ZENRILIN for DiskIdentity/Marshaling/AmMediaTypeArrayMarshaler.vb, which reads an array
' of these with Marshal.PtrToStructure; the fields follow the native layout.
Imports System.Runtime.InteropServices

Namespace DirectShowLib
    <StructLayout(LayoutKind.Sequential)>
    Public Class AMMediaType
        Public majorType As Guid
        Public subType As Guid
        <MarshalAs(UnmanagedType.Bool)> Public fixedSizeSamples As Boolean
        <MarshalAs(UnmanagedType.Bool)> Public temporalCompression As Boolean
        Public sampleSize As Integer
        Public formatType As Guid
        Public unkPtr As IntPtr
        Public formatSize As Integer
        Public formatPtr As IntPtr
    End Class
End Namespace

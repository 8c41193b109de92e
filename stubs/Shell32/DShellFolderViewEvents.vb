' Stand-in for the Windows Shell32 type library's DShellFolderViewEvents event interface and its
' five event delegates (the interop assembly is not to be had here; there is no COM).
' Compiled into ZENRILIN, whose Shell32/DShellFolderViewEvents_SinkHelper.vb implements it.
Namespace Shell32

    Public Interface DShellFolderViewEvents
        Sub SelectionChanged()
        Sub EnumDone()
        Function VerbInvoked() As Boolean
        Function DefaultVerbInvoked() As Boolean
        Function BeginDrag() As Boolean
    End Interface

    Public Delegate Sub DShellFolderViewEvents_SelectionChangedEventHandler()
    Public Delegate Sub DShellFolderViewEvents_EnumDoneEventHandler()
    Public Delegate Function DShellFolderViewEvents_VerbInvokedEventHandler() As Boolean
    Public Delegate Function DShellFolderViewEvents_DefaultVerbInvokedEventHandler() As Boolean
    Public Delegate Function DShellFolderViewEvents_BeginDragEventHandler() As Boolean

End Namespace

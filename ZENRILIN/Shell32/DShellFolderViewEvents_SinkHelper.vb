' Receives shell folder view events over COM and forwards each one to the matching public delegate
' field, doing nothing when that field is unset. Callers assign the delegates after construction;
' the three Boolean events return the delegate's answer, or False when no delegate is set.
Imports System.Runtime.InteropServices

Namespace Shell32
#Region "DShellFolderViewEvents Event Sink Helper"

    ''' <summary>
    ''' ClassInterfaceType.None exposes only the implemented event interface to COM, and FHidden
    ''' keeps the type out of type library browsers.
    ''' </summary>
    <ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)> _
    Public NotInheritable Class DShellFolderViewEvents_SinkHelper
        Implements DShellFolderViewEvents
        ''' <summary>
        ''' Starts with no handlers and a cookie of 0; the constructor is Friend, so only this
        ''' assembly can create sinks.
        ''' </summary>
        Friend Sub New()
            m_dwCookie = 0
            m_SelectionChangedDelegate = Nothing
            m_EnumDoneDelegate = Nothing
            m_VerbInvokedDelegate = Nothing
            m_DefaultVerbInvokedDelegate = Nothing
            m_BeginDragDelegate = Nothing
        End Sub

        Public m_SelectionChangedDelegate As DShellFolderViewEvents_SelectionChangedEventHandler
        Public m_EnumDoneDelegate As DShellFolderViewEvents_EnumDoneEventHandler
        Public m_VerbInvokedDelegate As DShellFolderViewEvents_VerbInvokedEventHandler
        Public m_DefaultVerbInvokedDelegate As DShellFolderViewEvents_DefaultVerbInvokedEventHandler
        Public m_BeginDragDelegate As DShellFolderViewEvents_BeginDragEventHandler

        Public Sub SelectionChanged() Implements DShellFolderViewEvents.SelectionChanged
            If m_SelectionChangedDelegate IsNot Nothing Then
                m_SelectionChangedDelegate()
            End If
        End Sub

        Public Sub EnumDone() Implements DShellFolderViewEvents.EnumDone
            If m_EnumDoneDelegate IsNot Nothing Then
                m_EnumDoneDelegate()
            End If
        End Sub

        ''' <summary>
        ''' With no delegate the function falls through and returns the Boolean default, False.
        ''' </summary>
        Public Function VerbInvoked() As Boolean Implements DShellFolderViewEvents.VerbInvoked
            If m_VerbInvokedDelegate IsNot Nothing Then
                Return m_VerbInvokedDelegate()
            End If
        End Function

        Public Function DefaultVerbInvoked() As Boolean Implements DShellFolderViewEvents.DefaultVerbInvoked
            If m_DefaultVerbInvokedDelegate IsNot Nothing Then
                Return m_DefaultVerbInvokedDelegate()
            End If
        End Function

        Public Function BeginDrag() As Boolean Implements DShellFolderViewEvents.BeginDrag
            If m_BeginDragDelegate IsNot Nothing Then
                Return m_BeginDragDelegate()
            End If
        End Function

        ''' <summary>
        ''' Public and only zeroed here; this class never reads it.
        ''' </summary>
        Public m_dwCookie As Integer
    End Class

#End Region
End Namespace

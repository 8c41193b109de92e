/*
 * Receives shell folder view events through the DShellFolderViewEvents interface and forwards each
 * to a delegate field assigned from outside, doing nothing for void events and returning false for
 * bool events when that delegate is null.
 */
namespace Shell32
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None means COM clients reach the object only through the implemented
    /// event interface, not a generated class interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class DShellFolderViewEvents_SinkHelper : DShellFolderViewEvents
    {
        public DShellFolderViewEvents_SelectionChangedEventHandler m_SelectionChangedDelegate;
        public DShellFolderViewEvents_EnumDoneEventHandler m_EnumDoneDelegate;
        public DShellFolderViewEvents_VerbInvokedEventHandler m_VerbInvokedDelegate;
        public DShellFolderViewEvents_DefaultVerbInvokedEventHandler m_DefaultVerbInvokedDelegate;
        public DShellFolderViewEvents_BeginDragEventHandler m_BeginDragDelegate;
        /// <summary>
        /// Starts at 0; no method shown here reads or changes it.
        /// </summary>
        public int m_dwCookie = 0;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SelectionChanged()
        {
            if (this.m_SelectionChangedDelegate != null)
            {
                this.m_SelectionChangedDelegate();
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void EnumDone()
        {
            if (this.m_EnumDoneDelegate != null)
            {
                this.m_EnumDoneDelegate();
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool VerbInvoked()
        {
            // The && short-circuits, so a null delegate yields false without a call, otherwise the
            // handler's own result; DefaultVerbInvoked and BeginDrag follow the same pattern.
            return ((this.m_VerbInvokedDelegate != null) && this.m_VerbInvokedDelegate());
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool DefaultVerbInvoked()
        {
            return ((this.m_DefaultVerbInvokedDelegate != null) && this.m_DefaultVerbInvokedDelegate());
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool BeginDrag()
        {
            return ((this.m_BeginDragDelegate != null) && this.m_BeginDragDelegate());
        }
		[MethodImpl(MethodImplOptions.NoInlining)]
        internal DShellFolderViewEvents_SinkHelper()
        {
            // A new sink starts with all five handlers cleared, so it forwards nothing until one
            // is assigned.
            this.m_SelectionChangedDelegate = null;
            this.m_EnumDoneDelegate = null;
            this.m_VerbInvokedDelegate = null;
            this.m_DefaultVerbInvokedDelegate = null;
            this.m_BeginDragDelegate = null;
        }
    }
}

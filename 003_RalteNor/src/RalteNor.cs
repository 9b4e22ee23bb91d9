/*
 * Wraps a COM TFTP control so .NET code can call it and receive its events. PridaDexClass is the
 * imported control: its extern methods are forwarded over COM by dispatch id, and its events come
 * through the _DSKTftpEvents source interface. _DSKTftpEvents_SinkHelper implements that interface
 * and passes each callback to the matching delegate field, typed by one of the four delegates
 * declared last.
 */
namespace RalteNor
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Each callback checks its delegate for null first, so an event with no handler attached is
    /// ignored instead of throwing.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _DSKTftpEvents_SinkHelper : _DSKTftpEvents
    {
        /// <summary>
        /// Public and set to 0 by the constructor; nothing in this class reads it.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// One delegate field per event; any field left null makes that event a no-op, and since
        /// the fields are public, code holding the helper can replace them at any time.
        /// </summary>
        public _DSKTftpEvents_TftpCompletedEventHandler m_TftpCompletedDelegate;

        public _DSKTftpEvents_TftpQueryCompletedEventHandler m_TftpQueryCompletedDelegate;

        public _DSKTftpEvents_TftpProgressEventHandler m_TftpProgressDelegate;

        public _DSKTftpEvents_TftpRetransmitEventHandler m_TftpRetransmitDelegate;

        public void TftpCompleted()
        {
            if (this.m_TftpCompletedDelegate != null)
            {
                this.m_TftpCompletedDelegate();
            }
        }

        /// <summary>
        /// The eight arguments reach the delegate in the same order as the COM event, from action
        /// through time.
        /// </summary>
        public void TftpQueryCompleted(short nAction, string strHost, string strRemoteFile, string strLocalFile, int lStatus, short nMode, int lSize, int lTime)
        {
            if (this.m_TftpQueryCompletedDelegate != null)
            {
                this.m_TftpQueryCompletedDelegate(nAction, strHost, strRemoteFile, strLocalFile, lStatus, nMode, lSize, lTime);
            }
        }

        public void TftpProgress(short nPercentComplete, int nBytesTransferred)
        {
            if (this.m_TftpProgressDelegate != null)
            {
                this.m_TftpProgressDelegate(nPercentComplete, nBytesTransferred);
            }
        }

        public void TftpRetransmit(short nOpCode, int lBlockIndex, int lBlockSize)
        {
            if (this.m_TftpRetransmitDelegate != null)
            {
                this.m_TftpRetransmitDelegate(nOpCode, lBlockIndex, lBlockSize);
            }
        }

        /// <summary>
        /// Internal, so only this assembly can create a helper; it starts with no handlers and a
        /// zero cookie.
        /// </summary>
        internal _DSKTftpEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_TftpCompletedDelegate = null;
            this.m_TftpQueryCompletedDelegate = null;
            this.m_TftpProgressDelegate = null;
            this.m_TftpRetransmitDelegate = null;
        }
    }

    /// <summary>
    /// ComImport makes the runtime create the registered COM object for this Guid and run the
    /// extern members on it; the ComSourceInterfaces string is a null-terminated list naming
    /// _DSKTftpEvents as the event interface.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl), Guid("18182C7B-7DDC-4A9B-AC65-2162BA3BDE82"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("RalteNor._DSKTftpEvents\0\0")]
    public class PridaDexClass : _DSKTftp, PridaDex, _DSKTftpEvents_Event
    {
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int Get([MarshalAs(UnmanagedType.BStr)] string strHost, [MarshalAs(UnmanagedType.BStr)] string strRemoteFile, [MarshalAs(UnmanagedType.BStr)] string strLocalFile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
        public virtual extern int Put([MarshalAs(UnmanagedType.BStr)] string strHost, [MarshalAs(UnmanagedType.BStr)] string strRemoteFile, [MarshalAs(UnmanagedType.BStr)] string strLocalFile);
        [DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void ResetTftpSettings();
        /// <summary>
        /// Each ref object is marshaled as a VARIANT, so callers pass variables that come back
        /// filled in; their names match the TftpQueryCompleted arguments.
        /// </summary>
        [DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int TftpGetStatus([MarshalAs(UnmanagedType.Struct)] ref object pvarAction, [MarshalAs(UnmanagedType.Struct)] ref object pvarHost, [MarshalAs(UnmanagedType.Struct)] ref object pvarRemoteFile, [MarshalAs(UnmanagedType.Struct)] ref object pvarLocalFile, [MarshalAs(UnmanagedType.Struct)] ref object pvarStatus, [MarshalAs(UnmanagedType.Struct)] ref object pvarMode, [MarshalAs(UnmanagedType.Struct)] ref object pvarSize, [MarshalAs(UnmanagedType.Struct)] ref object pvarTime);
        [DispId(13), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void TftpReset();
        /// <summary>
        /// These extern events are wired by the runtime through the source interface, so adding a
        /// handler connects it to the control's callbacks.
        /// </summary>
        public virtual extern event _DSKTftpEvents_TftpCompletedEventHandler TftpCompleted;
        public virtual extern event _DSKTftpEvents_TftpQueryCompletedEventHandler TftpQueryCompleted;
        public virtual extern event _DSKTftpEvents_TftpProgressEventHandler TftpProgress;
        public virtual extern event _DSKTftpEvents_TftpRetransmitEventHandler TftpRetransmit;
    }

    /// <summary>
    /// The four delegates mirror the _DSKTftpEvents methods parameter for parameter, with strings
    /// crossing as BSTR.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DSKTftpEvents_TftpCompletedEventHandler();

    [ComVisible(false)]
    public delegate void _DSKTftpEvents_TftpProgressEventHandler(short nPercentComplete, int nBytesTransferred);

    [ComVisible(false)]
    public delegate void _DSKTftpEvents_TftpQueryCompletedEventHandler(short nAction, [MarshalAs(UnmanagedType.BStr)] string strHost, [MarshalAs(UnmanagedType.BStr)] string strRemoteFile, [MarshalAs(UnmanagedType.BStr)] string strLocalFile, int lStatus, short nMode, int lSize, int lTime);

    [ComVisible(false)]
    public delegate void _DSKTftpEvents_TftpRetransmitEventHandler(short nOpCode, int lBlockIndex, int lBlockSize);
}

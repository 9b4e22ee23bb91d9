/*
 * Declares the callbacks the TFTP control raises, as a dispatch interface that
 * _DSKTftpEvents_SinkHelper implements in order to receive them.
 */
namespace RalteNor
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("9E2AB344-4092-41E9-AAF6-BDF6C167E9A6"), ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DSKTftpEvents
    {
        /// <summary>
        /// The control calls these by DispId, so TftpCompleted is 2 and TftpQueryCompleted is 1
        /// despite their order here; the ids, not the order, must match the control.
        /// </summary>
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void TftpCompleted();
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void TftpQueryCompleted(short nAction, [MarshalAs(UnmanagedType.BStr)] string strHost, [MarshalAs(UnmanagedType.BStr)] string strRemoteFile, [MarshalAs(UnmanagedType.BStr)] string strLocalFile, int lStatus, short nMode, int lSize, int lTime);
        [DispId(3), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void TftpProgress(short nPercentComplete, int nBytesTransferred);
        [DispId(4), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void TftpRetransmit(short nOpCode, int lBlockIndex, int lBlockSize);
    }
}

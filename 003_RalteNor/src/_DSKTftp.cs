/*
 * Declares the dispatch-only interface of the TFTP control, which PridaDexClass implements with
 * the same members and dispatch ids. Calls go through IDispatch, so each member is picked by its
 * DispId rather than by its position in the declaration.
 */
namespace RalteNor
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("AD5D9343-88B5-4D5C-8843-14D5BEFD0CCF"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DSKTftp
    {
        /// <summary>
        /// Ids run from 9 to 13 across the five members and must stay equal to those in
        /// PridaDexClass and in the control itself. Strings cross as BSTR.
        /// </summary>
        [DispId(9), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int Get([MarshalAs(UnmanagedType.BStr)] string strHost, [MarshalAs(UnmanagedType.BStr)] string strRemoteFile, [MarshalAs(UnmanagedType.BStr)] string strLocalFile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
        int Put([MarshalAs(UnmanagedType.BStr)] string strHost, [MarshalAs(UnmanagedType.BStr)] string strRemoteFile, [MarshalAs(UnmanagedType.BStr)] string strLocalFile);
        [DispId(11), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ResetTftpSettings();
        /// <summary>
        /// Eight by-ref VARIANT outputs; they are typed as object so that any VARIANT type can come
        /// back in them.
        /// </summary>
        [DispId(12), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int TftpGetStatus([MarshalAs(UnmanagedType.Struct)] ref object pvarAction, [MarshalAs(UnmanagedType.Struct)] ref object pvarHost, [MarshalAs(UnmanagedType.Struct)] ref object pvarRemoteFile, [MarshalAs(UnmanagedType.Struct)] ref object pvarLocalFile, [MarshalAs(UnmanagedType.Struct)] ref object pvarStatus, [MarshalAs(UnmanagedType.Struct)] ref object pvarMode, [MarshalAs(UnmanagedType.Struct)] ref object pvarSize, [MarshalAs(UnmanagedType.Struct)] ref object pvarTime);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(13)]
        void TftpReset();
    }
}

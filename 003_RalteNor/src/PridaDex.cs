namespace RalteNor
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The control's coclass interface: its methods and its events. A variable of this type
    /// creates PridaDexClass and reaches the events through _DSKTftpEvents_EventProvider.
    /// </summary>
    [ComImport, Guid("AD5D9343-88B5-4D5C-8843-14D5BEFD0CCF"), CoClass(typeof(PridaDexClass))]
    public interface PridaDex : _DSKTftp, _DSKTftpEvents_Event
    {
    }
}

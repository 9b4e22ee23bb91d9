namespace RalteNor
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The events of _DSKTftpEvents as .NET events. For a COM object the runtime makes a
    /// _DSKTftpEvents_EventProvider that connects each handler to the control's connection point.
    /// </summary>
    [ComVisible(false), ComEventInterface(typeof(_DSKTftpEvents), typeof(_DSKTftpEvents_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _DSKTftpEvents_Event
    {
        event _DSKTftpEvents_TftpCompletedEventHandler TftpCompleted;
        event _DSKTftpEvents_TftpQueryCompletedEventHandler TftpQueryCompleted;
        event _DSKTftpEvents_TftpProgressEventHandler TftpProgress;
        event _DSKTftpEvents_TftpRetransmitEventHandler TftpRetransmit;
    }
}

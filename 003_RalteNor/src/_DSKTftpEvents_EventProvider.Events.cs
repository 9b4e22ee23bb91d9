/*
 * Exposes the control's four events through explicit implementations of _DSKTftpEvents_Event. Each
 * accessor forwards to the add_ or remove_ method of its event. Finalize tears down all the
 * connections: it unadvises every sink helper in m_aEventSinkHelpers from m_ConnectionPoint, then
 * releases the point.
 */
namespace RalteNor{using System;
using System.Threading;
using System.Runtime.InteropServices;

  internal sealed partial class _DSKTftpEvents_EventProvider {
    event _DSKTftpEvents_TftpCompletedEventHandler _DSKTftpEvents_Event.TftpCompleted
    {
      add { add_TftpCompleted(value); }
      remove { remove_TftpCompleted(value); }
    }

    event _DSKTftpEvents_TftpQueryCompletedEventHandler _DSKTftpEvents_Event.TftpQueryCompleted
    {
      add { add_TftpQueryCompleted(value); }
      remove { remove_TftpQueryCompleted(value); }
    }

    event _DSKTftpEvents_TftpProgressEventHandler _DSKTftpEvents_Event.TftpProgress
    {
      add { add_TftpProgress(value); }
      remove { remove_TftpProgress(value); }
    }

    event _DSKTftpEvents_TftpRetransmitEventHandler _DSKTftpEvents_Event.TftpRetransmit
    {
      add { add_TftpRetransmit(value); }
      remove { remove_TftpRetransmit(value); }
    }

    /// <summary>
    /// Unadvises every listed sink helper and releases the connection point. It runs from
    /// Dispose and, like a finalizer, throws nothing.
    /// </summary>
    public void Finalize()
    {
      // Holds the lock on this object while the helper list is walked and the point released.
      Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint != null)
        {
          foreach (_DSKTftpEvents_SinkHelper helper in m_aEventSinkHelpers)
          {
            // Each helper's cookie is the one the control returned when that helper was advised.
            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
          }
          // Drops the runtime wrapper's reference to the control's connection point.
          Marshal.ReleaseComObject(m_ConnectionPoint);
        }
      }
      catch (Exception)
      {
      }
      finally
      {
        // Exit sits in finally, so the lock is freed even when an Unadvise throws.
        Monitor.Exit(this);
      }
    }
  }
}

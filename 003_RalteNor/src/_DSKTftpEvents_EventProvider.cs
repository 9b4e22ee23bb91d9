/*
 * Connects .NET handlers to the four _DSKTftpEvents notifications of a COM object through its
 * connection point. Each add creates a new sink helper, subscribes it with Advise, stores the
 * returned cookie and the handler in it, and keeps it in one list shared by all four events. Each
 * remove finds the first helper holding an equal delegate for that event, unsubscribes its cookie
 * and drops it. All adds and removes lock on the provider instance, and the connection point is
 * released when the last helper of any event goes away.
 */
namespace RalteNor{using System;
using System.Threading;
using System.Runtime.InteropServices;
using System.Collections;

  internal sealed partial class _DSKTftpEvents_EventProvider : _DSKTftpEvents_Event, IDisposable { 
    /// <summary>
    /// The connection point container is set once by the constructor and kept for the object's
    /// lifetime, so Init can look up the connection point again after a full release.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer  m_ConnectionPointContainer = null;
    /// <summary>
    /// One entry per successful add, mixing helpers for all four events; it is null both before the
    /// first add and after the last remove.
    /// </summary>
    private System.Collections.ArrayList    m_aEventSinkHelpers = null;
    /// <summary>
    /// Stays non-null while at least one helper is subscribed; the add methods test it to decide
    /// whether Init must run.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint            m_ConnectionPoint = null;

    /// <summary>
    /// Looks up the connection point for the event interface _DSKTftpEvents. It runs
    /// lazily on the first add and again after the last remove has released the connection. If
    /// FindConnectionPoint fails, interop throws; the helper list is then never created and
    /// m_ConnectionPoint stays null, so the next add tries again.
    /// </summary>
    private void Init()
    {
      System.Guid iidEvent = typeof(_DSKTftpEvents).GUID;
      System.Runtime.InteropServices.ComTypes.IConnectionPoint cpTemp = null;
      m_ConnectionPointContainer.FindConnectionPoint(ref iidEvent, out cpTemp);

      m_ConnectionPoint = cpTemp;
      m_aEventSinkHelpers = new ArrayList();
    }

    public void add_TftpCompleted(_DSKTftpEvents_TftpCompletedEventHandler handler)
    {
      // The lock covers the lazy Init, the Advise call and the list update, so concurrent adds
      // cannot both run Init or corrupt the list.
      Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
        {
          Init();
        }
        _DSKTftpEvents_SinkHelper helper = new _DSKTftpEvents_SinkHelper();
        int cookie ;
        // Advise runs before the handler is stored or the helper is listed, so if it throws,
        // nothing is recorded for this handler.
        m_ConnectionPoint.Advise(helper, out cookie);
        helper.m_dwCookie = cookie;
        helper.m_TftpCompletedDelegate = handler;
        m_aEventSinkHelpers.Add(helper);
      }
      finally
      {
        Monitor.Exit(this);
      }
    }

    /// <summary>
    /// Removes only one subscription per call: if the same handler was added twice, there are two
    /// helpers and the second stays subscribed until a later remove.
    /// </summary>
    public void remove_TftpCompleted(_DSKTftpEvents_TftpCompletedEventHandler handler)
    {
      Monitor.Enter(this);
      try
      {
        if (m_aEventSinkHelpers != null)
        {
          // The count is taken before RemoveAt, so a count of 1 means the matched helper was the
          // only one left of any event type. Example: with one TftpCompleted helper and one
          // TftpProgress helper, removing the first sees count 2 and keeps the connection;
          // removing the second then sees count 1 and releases it.
          int count = m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; index++)
          {
            _DSKTftpEvents_SinkHelper helper = 
              (_DSKTftpEvents_SinkHelper)m_aEventSinkHelpers[index];
            // Helpers created for the other three events hold null in this field, so the null test
            // skips them. Delegate Equals matches on the same target and method, not only on the
            // same instance.
            if (helper.m_TftpCompletedDelegate != null && helper.m_TftpCompletedDelegate.Equals(handler))
            {
              m_aEventSinkHelpers.RemoveAt(index);
              // Each helper was advised on its own, so its own cookie ends exactly that one
              // subscription.
              m_ConnectionPoint.Unadvise(helper.m_dwCookie);
              if (count == 1)
              {
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              // Leaving the loop right after RemoveAt is needed because the list has shrunk and
              // the captured count no longer matches it.
              break;
            }
          }
        }
      }
      finally
      {
        Monitor.Exit(this);
      }
    }

    /// <summary>
    /// Follows the same steps as add_TftpCompleted but stores the handler in the query-completed
    /// field of the helper.
    /// </summary>
    public void add_TftpQueryCompleted(_DSKTftpEvents_TftpQueryCompletedEventHandler handler)
    {
      Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
        {
          Init();
        }
        _DSKTftpEvents_SinkHelper helper = new _DSKTftpEvents_SinkHelper();
        int cookie ;
        m_ConnectionPoint.Advise(helper, out cookie);
        helper.m_dwCookie = cookie;
        helper.m_TftpQueryCompletedDelegate = handler;
        m_aEventSinkHelpers.Add(helper);
      }
      finally
      {
        Monitor.Exit(this);
      }
    }

    /// <summary>
    /// Same matching and release rules as remove_TftpCompleted, applied to the query-completed
    /// delegate.
    /// </summary>
    public void remove_TftpQueryCompleted(_DSKTftpEvents_TftpQueryCompletedEventHandler handler)
    {
      Monitor.Enter(this);
      try
      {
        if (m_aEventSinkHelpers != null)
        {
          int count = m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; index++)
          {
            _DSKTftpEvents_SinkHelper helper = 
              (_DSKTftpEvents_SinkHelper)m_aEventSinkHelpers[index];
            if (helper.m_TftpQueryCompletedDelegate != null && helper.m_TftpQueryCompletedDelegate.Equals(handler))
            {
              m_aEventSinkHelpers.RemoveAt(index);
              m_ConnectionPoint.Unadvise(helper.m_dwCookie);
              if (count == 1)
              {
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
      finally
      {
        Monitor.Exit(this);
      }
    }

    /// <summary>
    /// Same steps as the other add methods; only the progress delegate field of the new helper is
    /// set.
    /// </summary>
    public void add_TftpProgress(_DSKTftpEvents_TftpProgressEventHandler handler)
    {
      Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
        {
          Init();
        }
        _DSKTftpEvents_SinkHelper helper = new _DSKTftpEvents_SinkHelper();
        int cookie ;
        m_ConnectionPoint.Advise(helper, out cookie);
        helper.m_dwCookie = cookie;
        helper.m_TftpProgressDelegate = handler;
        m_aEventSinkHelpers.Add(helper);
      }
      finally
      {
        Monitor.Exit(this);
      }
    }

    /// <summary>
    /// Same matching and release rules as remove_TftpCompleted, applied to the progress delegate.
    /// </summary>
    public void remove_TftpProgress(_DSKTftpEvents_TftpProgressEventHandler handler)
    {
      Monitor.Enter(this);
      try
      {
        if (m_aEventSinkHelpers != null)
        {
          int count = m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; index++)
          {
            _DSKTftpEvents_SinkHelper helper = 
              (_DSKTftpEvents_SinkHelper)m_aEventSinkHelpers[index];
            if (helper.m_TftpProgressDelegate != null && helper.m_TftpProgressDelegate.Equals(handler))
            {
              m_aEventSinkHelpers.RemoveAt(index);
              m_ConnectionPoint.Unadvise(helper.m_dwCookie);
              if (count == 1)
              {
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
      finally
      {
        Monitor.Exit(this);
      }
    }

    /// <summary>
    /// Same steps as the other add methods; only the retransmit delegate field of the new helper is
    /// set.
    /// </summary>
    public void add_TftpRetransmit(_DSKTftpEvents_TftpRetransmitEventHandler handler)
    {
      Monitor.Enter(this);
      try
      {
        if (m_ConnectionPoint == null)
        {
          Init();
        }
        _DSKTftpEvents_SinkHelper helper = new _DSKTftpEvents_SinkHelper();
        int cookie ;
        m_ConnectionPoint.Advise(helper, out cookie);
        helper.m_dwCookie = cookie;
        helper.m_TftpRetransmitDelegate = handler;
        m_aEventSinkHelpers.Add(helper);
      }
      finally
      {
        Monitor.Exit(this);
      }
    }

    /// <summary>
    /// Same matching and release rules as remove_TftpCompleted, applied to the retransmit delegate.
    /// </summary>
    public void remove_TftpRetransmit(_DSKTftpEvents_TftpRetransmitEventHandler handler)
    {
      Monitor.Enter(this);
      try
      {
        if (m_aEventSinkHelpers != null)
        {
          int count = m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; index++)
          {
            _DSKTftpEvents_SinkHelper helper = 
              (_DSKTftpEvents_SinkHelper)m_aEventSinkHelpers[index];
            if (helper.m_TftpRetransmitDelegate != null && helper.m_TftpRetransmitDelegate.Equals(handler))
            {
              m_aEventSinkHelpers.RemoveAt(index);
              m_ConnectionPoint.Unadvise(helper.m_dwCookie);
              if (count == 1)
              {
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
      finally
      {
        Monitor.Exit(this);
      }
    }

    /// <summary>
    /// The cast throws InvalidCastException at construction if obj does not implement
    /// IConnectionPointContainer.
    /// </summary>
    public _DSKTftpEvents_EventProvider(Object obj) {
      m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)obj;
    }

    public void Dispose()
    {
      // Finalize runs here directly, and SuppressFinalize stops the runtime from running it a
      // second time when the object is collected.
      Finalize();
      GC.SuppressFinalize(this);
    }
  }
}

#pragma warning disable CS0108

namespace CADViewLib
{
  internal sealed partial class IBlockEvents_EventProvider : IBlockEvents_Event, System.IDisposable
  {
    /// <summary>
    /// Set once by the constructor. Init asks it for the connection point, so it must be non-null
    /// before the first add.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    /// <summary>
    /// Holds one helper per add call, shared by all three event kinds of this class. It is null
    /// until the first add and null again after the last remove, and the remove accessors treat
    /// null as nothing subscribed.
    /// </summary>
    private System.Collections.ArrayList m_aEventSinkHelpers;
    /// <summary>
    /// Found lazily in Init and also used as the initialization flag: every add accessor calls Init
    /// while this is null.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Runs under the caller's lock. It replaces both fields, so it is only called while the
    /// connection point is null; otherwise live helpers and their cookies would be lost.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
      // The Guid(byte[]) constructor requires exactly 16 bytes and throws otherwise.
      var eventsGuid = new System.Guid(new byte[] { 111, 205, 208, 22, 5, 236, 216, 74, 177, 166, 214, 192, 81, 55, 67, 220 });
      // The ComTypes signature reports a failed lookup by throwing. In that case neither field
      // changes and the next add retries Init.
      m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
      m_ConnectionPoint = connectionPoint;
      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    /// <summary>
    /// Each call opens its own Advise subscription with its own helper. Adding the same delegate
    /// twice therefore gives two helpers and two subscriptions, and it takes two removes to undo
    /// them.
    /// </summary>
    public void add_OnDraw(IBlockEvents_OnDrawEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        // Enter sets lockTaken only once the lock is held, so the finally block exits only a lock
        // that was actually acquired. The lock is on this instance, so all add and remove calls on
        // one provider run one at a time.
        System.Threading.Monitor.Enter(this, ref lockTaken);
        // Null means no subscription is open yet, or the last one was removed. Init then rebuilds
        // both the connection point and the list.
        if (m_ConnectionPoint == null) {
          Init();
        }
        var pEventSinkHelper = new IBlockEvents_SinkHelper();
        var dwCookie = 0;
        // Advise runs before the helper is listed. If it throws, nothing is added and the list
        // holds no helper without a valid cookie.
        m_ConnectionPoint.Advise(pEventSinkHelper, out dwCookie);
        // The cookie is stored on the helper because Unadvise needs it to end exactly this
        // subscription and no other.
        pEventSinkHelper.m_dwCookie = dwCookie;
        pEventSinkHelper.m_OnDrawDelegate = cb;
        m_aEventSinkHelpers.Add(pEventSinkHelper);
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Removes at most one subscription: the first helper, in insertion order, whose OnDraw
    /// delegate equals cb. If nothing was ever added, or no helper matches, the call changes
    /// nothing.
    /// </summary>
    public void remove_OnDraw(IBlockEvents_OnDrawEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        // Null means no subscription is open, so there is nothing to Unadvise or release.
        if (m_aEventSinkHelpers != null) {
          // The count is read once before any removal. The break right after RemoveAt keeps the
          // loop from reading past the shortened list.
          var count = m_aEventSinkHelpers.Count;
          var index = 0;
          if (0 < count)
          {
            do
            {
              var pEventSinkHelper = (IBlockEvents_SinkHelper) m_aEventSinkHelpers[index];
              var onDrawDelegate = pEventSinkHelper.m_OnDrawDelegate;
              // Helpers created by the other add accessors leave this delegate field null, so the
              // null check skips them. Delegate equality compares target, method and invocation
              // list, so a fresh delegate built for the same method and object still matches.
              if (onDrawDelegate != null && onDrawDelegate.Equals(cb))
              {
                m_aEventSinkHelpers.RemoveAt(index);
                // The helper is already out of the list at this point. If Unadvise throws, the
                // lock is still released by the finally block.
                m_ConnectionPoint.Unadvise(pEventSinkHelper.m_dwCookie);
                // The count is the size before RemoveAt, so 1 means this was the last helper of
                // any event kind. Example: adding OnDraw and then OnIterate gives a count of 2.
                // Removing OnDraw keeps the connection point, and a later removal of OnIterate
                // sees a count of 1 and tears it down.
                if (1 >= count) {
                  // Releasing the wrapper and nulling both fields returns the provider to its
                  // initial state, so the next add runs Init again.
                  System.Runtime.InteropServices.Marshal.ReleaseComObject(
                    m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            } while (++index < count);
          }
        }
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Follows the same steps as add_OnDraw, but the new helper carries only an OnBoxPointProc
    /// delegate. It shares the single connection point and list with the other event kinds.
    /// </summary>
    public void add_OnBoxPointProc(IBlockEvents_OnBoxPointProcEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_ConnectionPoint == null) {
          Init();
        }

        var pEventSinkHelper = new IBlockEvents_SinkHelper();
        var dwCookie = 0;
        m_ConnectionPoint.Advise(pEventSinkHelper, out dwCookie);
        pEventSinkHelper.m_dwCookie = dwCookie;
        // Only this field is set, so remove_OnDraw and remove_OnIterate never match this helper.
        pEventSinkHelper.m_OnBoxPointProcDelegate = cb;
        m_aEventSinkHelpers.Add(pEventSinkHelper);
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Mirrors remove_OnDraw, matching on the OnBoxPointProc delegate. Removing the last helper of
    /// any kind closes the shared connection point.
    /// </summary>
    public void remove_OnBoxPointProc(IBlockEvents_OnBoxPointProcEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_aEventSinkHelpers != null) {
          var count = m_aEventSinkHelpers.Count;
          var index = 0;
          if (0 < count)
          {
            do
            {
              var pEventSinkHelper = (IBlockEvents_SinkHelper) m_aEventSinkHelpers[index];
              var onBoxPointProcDelegate = pEventSinkHelper.m_OnBoxPointProcDelegate;
              if (onBoxPointProcDelegate != null && onBoxPointProcDelegate.Equals(cb))
              {
                m_aEventSinkHelpers.RemoveAt(index);
                m_ConnectionPoint.Unadvise(pEventSinkHelper.m_dwCookie);
                // The same count rule applies here. A remaining OnDraw or OnIterate helper keeps
                // the connection point open.
                if (1 >= count) {
                  System.Runtime.InteropServices.Marshal.ReleaseComObject(
                    m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            } while (++index < count);
          }
        }
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Same flow for the OnIterate event. Its helper joins the shared list and is told apart only
    /// by which delegate field is set.
    /// </summary>
    public void add_OnIterate(IBlockEvents_OnIterateEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_ConnectionPoint == null) {
          Init();
        }
        var pEventSinkHelper = new IBlockEvents_SinkHelper();
        var dwCookie = 0;
        m_ConnectionPoint.Advise(pEventSinkHelper, out dwCookie);
        pEventSinkHelper.m_dwCookie = dwCookie;
        pEventSinkHelper.m_OnIterateDelegate = cb;
        m_aEventSinkHelpers.Add(pEventSinkHelper);
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Matches on the OnIterate delegate and removes only the first match. Calling it with a
    /// delegate that was never added leaves everything untouched.
    /// </summary>
    public void remove_OnIterate(IBlockEvents_OnIterateEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_aEventSinkHelpers != null) {
          var count = m_aEventSinkHelpers.Count;
          var index = 0;
          if (0 < count)
          {
            do
            {
              var pEventSinkHelper = (IBlockEvents_SinkHelper) m_aEventSinkHelpers[index];
              var onIterateDelegate = pEventSinkHelper.m_OnIterateDelegate;
              if (onIterateDelegate != null && onIterateDelegate.Equals(cb))
              {
                m_aEventSinkHelpers.RemoveAt(index);
                m_ConnectionPoint.Unadvise(pEventSinkHelper.m_dwCookie);
                // Only when the removed helper was the sole entry is the connection point
                // released, whichever event kind it served.
                if (1 >= count) {
                  System.Runtime.InteropServices.Marshal.ReleaseComObject(
                    m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            } while (++index < count);
          }
        }
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// The cast throws InvalidCastException if the container object does not expose
    /// IConnectionPointContainer. No connection point is looked up until the first add.
    /// </summary>
    public IBlockEvents_EventProvider(object container) {
      m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
    }

    /// <summary>
    /// Calls Release and then GC.SuppressFinalize, so the runtime skips finalization of this
    /// instance after an explicit Dispose.
    /// </summary>
    public void Dispose()
    {
      Release();
      System.GC.SuppressFinalize(this);
    }
  }

  internal sealed partial class IToolBoxEvents_EventProvider : IToolBoxEvents_Event, System.IDisposable
  {
    /// <summary>
    /// Same role as in the block provider: kept from the constructor and used by Init for the
    /// lookup.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    /// <summary>
    /// Created by Init together with the connection point.
    /// </summary>
    private System.Collections.ArrayList m_aEventSinkHelpers;
    /// <summary>
    /// Null until Init succeeds.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Same lazy lookup as the block provider, using this class's own GUID bytes. It must run under
    /// the instance lock like the other Init methods, since it overwrites both fields.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
      var eventsGuid = new System.Guid(new byte[] { 245, 23, 237, 231, 132, 207, 177, 72, 146, 158, 133, 100, 173, 47, 223, 72 });
      m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
      m_ConnectionPoint = connectionPoint;
      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    /// <summary>
    /// Only stores the cast container; the connection point is looked up later.
    /// </summary>
    public IToolBoxEvents_EventProvider(object container) {
      m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
    }

    /// <summary>
    /// Same Dispose sequence as the block provider: Release, then suppress finalization.
    /// </summary>
    public void Dispose()
    {
      Release();
      System.GC.SuppressFinalize(this);
    }
  }

  internal sealed partial class IConverterEvents_EventProvider : IConverterEvents_Event, System.IDisposable
  {
    /// <summary>
    /// Kept from the constructor; Init asks it for the connection point.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    private System.Collections.ArrayList m_aEventSinkHelpers;
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Same lookup and list creation as in the other providers, with this class's own GUID bytes.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
      var eventsGuid = new System.Guid(new byte[] { 3, 86, 219, 169, 89, 148, 64, 65, 131, 213, 225, 99, 239, 56, 125, 147 });
      m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
      m_ConnectionPoint = connectionPoint;
      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    /// <summary>
    /// The cast fails with InvalidCastException when the object lacks IConnectionPointContainer.
    /// </summary>
    public IConverterEvents_EventProvider(object container) {
      m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
    }

    /// <summary>
    /// Calls Release first, then tells the runtime not to finalize this instance.
    /// </summary>
    public void Dispose()
    {
      Release();
      System.GC.SuppressFinalize(this);
    }
  }

  internal sealed partial class ITextEvents_EventProvider : ITextEvents_Event, System.IDisposable
  {
    /// <summary>
    /// Same three-field layout as the block provider. The list here holds ITextEvents_SinkHelper
    /// entries for both text event kinds.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    private System.Collections.ArrayList m_aEventSinkHelpers;
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Looks up the text event connection point by this class's GUID bytes and starts an empty
    /// helper list.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
      var eventsGuid = new System.Guid(new byte[] { 141, 18, 70, 100, 22, 112, 249, 71, 141, 123, 39, 129, 202, 18, 123, 246 });
      m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
      m_ConnectionPoint = connectionPoint;
      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    /// <summary>
    /// Same flow as the block provider's add_OnDraw, but it creates ITextEvents_SinkHelper
    /// instances, which the remove accessors cast back to that type.
    /// </summary>
    public void add_OnDraw(ITextEvents_OnDrawEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_ConnectionPoint == null) {
          Init();
        }
        var pEventSinkHelper = new ITextEvents_SinkHelper();
        var dwCookie = 0;
        // The cookie returned here is the only handle for cancelling this subscription later.
        m_ConnectionPoint.Advise(pEventSinkHelper, out dwCookie);
        pEventSinkHelper.m_dwCookie = dwCookie;
        pEventSinkHelper.m_OnDrawDelegate = cb;
        m_aEventSinkHelpers.Add(pEventSinkHelper);
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Removes the first helper whose OnDraw delegate equals cb. With a count of 1 before removal,
    /// it also releases the connection point.
    /// </summary>
    public void remove_OnDraw(ITextEvents_OnDrawEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_aEventSinkHelpers != null) {
          var count = m_aEventSinkHelpers.Count;
          var index = 0;
          if (0 < count)
          {
            do
            {
              var pEventSinkHelper = (ITextEvents_SinkHelper) m_aEventSinkHelpers[index];
              var onDrawDelegate = pEventSinkHelper.m_OnDrawDelegate;
              // The null check skips helpers made by add_OnBoxPointProc, whose OnDraw field stays
              // unset.
              if (onDrawDelegate != null && onDrawDelegate.Equals(cb))
              {
                m_aEventSinkHelpers.RemoveAt(index);
                m_ConnectionPoint.Unadvise(pEventSinkHelper.m_dwCookie);
                // Example: with only one OnDraw handler added, the count is 1 and both fields are
                // cleared after Unadvise.
                if (1 >= count) {
                  System.Runtime.InteropServices.Marshal.ReleaseComObject(
                    m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            } while (++index < count);
          }
        }
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Adds a separate subscription for OnBoxPointProc on the same shared connection point.
    /// </summary>
    public void add_OnBoxPointProc(ITextEvents_OnBoxPointProcEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_ConnectionPoint == null) {
          Init();
        }

        var pEventSinkHelper = new ITextEvents_SinkHelper();
        var dwCookie = 0;
        m_ConnectionPoint.Advise(pEventSinkHelper, out dwCookie);
        pEventSinkHelper.m_dwCookie = dwCookie;
        pEventSinkHelper.m_OnBoxPointProcDelegate = cb;
        m_aEventSinkHelpers.Add(pEventSinkHelper);
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Matches on the OnBoxPointProc delegate. The break after the first match leaves any duplicate
    /// subscriptions in place.
    /// </summary>
    public void remove_OnBoxPointProc(ITextEvents_OnBoxPointProcEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_aEventSinkHelpers != null) {
          var count = m_aEventSinkHelpers.Count;
          var index = 0;
          if (0 < count)
          {
            do
            {
              var pEventSinkHelper = (ITextEvents_SinkHelper) m_aEventSinkHelpers[index];
              var onBoxPointProcDelegate = pEventSinkHelper.m_OnBoxPointProcDelegate;
              if (onBoxPointProcDelegate != null && onBoxPointProcDelegate.Equals(cb))
              {
                m_aEventSinkHelpers.RemoveAt(index);
                m_ConnectionPoint.Unadvise(pEventSinkHelper.m_dwCookie);
                // Tears down the connection only when this was the last helper of either text
                // event kind.
                if (1 >= count) {
                  System.Runtime.InteropServices.Marshal.ReleaseComObject(
                    m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            } while (++index < count);
          }
        }
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Stores the cast container; nothing is advised until the first add.
    /// </summary>
    public ITextEvents_EventProvider(object container) {
      m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
    }

    /// <summary>
    /// Release runs before finalization is suppressed.
    /// </summary>
    public void Dispose()
    {
      Release();
      System.GC.SuppressFinalize(this);
    }
  }

  internal sealed partial class IPolylineEvents_EventProvider : IPolylineEvents_Event, System.IDisposable
  {
    /// <summary>
    /// Kept from the constructor and used only by Init.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    /// <summary>
    /// Holds IPolylineEvents_SinkHelper entries for all three polyline event kinds.
    /// </summary>
    private System.Collections.ArrayList m_aEventSinkHelpers;
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Finds the polyline event connection point by this class's GUID bytes and starts an empty
    /// helper list.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
      var eventsGuid = new System.Guid(new byte[] { 164, 204, 229, 224, 216, 110, 104, 69, 186, 236, 233, 32, 178, 40, 16, 118 });
      m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
      m_ConnectionPoint = connectionPoint;
      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    /// <summary>
    /// Same flow as the other OnDraw add accessors. Each call adds one Advise subscription, even
    /// for a delegate that is already subscribed.
    /// </summary>
    public void add_OnDraw(IPolylineEvents_OnDrawEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_ConnectionPoint == null) {
          Init();
        }

        var pEventSinkHelper = new IPolylineEvents_SinkHelper();
        var dwCookie = 0;
        // If Advise throws, Init's results are kept, so the list stays empty and the next add
        // skips Init.
        m_ConnectionPoint.Advise(pEventSinkHelper, out dwCookie);
        pEventSinkHelper.m_dwCookie = dwCookie;
        pEventSinkHelper.m_OnDrawDelegate = cb;
        m_aEventSinkHelpers.Add(pEventSinkHelper);
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Removes the first helper whose OnDraw delegate equals cb. Helpers for other kinds are
    /// skipped because their OnDraw field is null.
    /// </summary>
    public void remove_OnDraw(IPolylineEvents_OnDrawEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_aEventSinkHelpers != null) {
          var count = m_aEventSinkHelpers.Count;
          var index = 0;
          if (0 < count)
          {
            do
            {
              var pEventSinkHelper = (IPolylineEvents_SinkHelper) m_aEventSinkHelpers[index];
              var onDrawDelegate = pEventSinkHelper.m_OnDrawDelegate;
              if (onDrawDelegate != null && onDrawDelegate.Equals(cb))
              {
                m_aEventSinkHelpers.RemoveAt(index);
                m_ConnectionPoint.Unadvise(pEventSinkHelper.m_dwCookie);
                // Example: OnDraw plus two OnIterate handlers give a count of 3 here, so the
                // connection point stays open. It closes only when the final helper of any kind is
                // removed.
                if (1 >= count) {
                  System.Runtime.InteropServices.Marshal.ReleaseComObject(
                    m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            } while (++index < count);
          }
        }
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Adds an OnBoxPointProc subscription alongside any OnDraw and OnIterate ones on the same
    /// connection point.
    /// </summary>
    public void add_OnBoxPointProc(IPolylineEvents_OnBoxPointProcEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_ConnectionPoint == null) {
          Init();
        }

        var pEventSinkHelper = new IPolylineEvents_SinkHelper();
        var dwCookie = 0;
        m_ConnectionPoint.Advise(pEventSinkHelper, out dwCookie);
        pEventSinkHelper.m_dwCookie = dwCookie;
        pEventSinkHelper.m_OnBoxPointProcDelegate = cb;
        m_aEventSinkHelpers.Add(pEventSinkHelper);
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Same search and teardown rules as remove_OnDraw, comparing the OnBoxPointProc delegates.
    /// </summary>
    public void remove_OnBoxPointProc(IPolylineEvents_OnBoxPointProcEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_aEventSinkHelpers != null) {
          var count = m_aEventSinkHelpers.Count;
          var index = 0;
          if (0 < count)
          {
            do
            {
              var pEventSinkHelper = (IPolylineEvents_SinkHelper) m_aEventSinkHelpers[index];
              var onBoxPointProcDelegate = pEventSinkHelper.m_OnBoxPointProcDelegate;
              if (onBoxPointProcDelegate != null && onBoxPointProcDelegate.Equals(cb))
              {
                m_aEventSinkHelpers.RemoveAt(index);
                m_ConnectionPoint.Unadvise(pEventSinkHelper.m_dwCookie);
                if (1 >= count) {
                  System.Runtime.InteropServices.Marshal.ReleaseComObject(
                    m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            } while (++index < count);
          }
        }
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Adds an OnIterate subscription. Like the other add accessors, it runs Init first if no
    /// connection point is open.
    /// </summary>
    public void add_OnIterate(IPolylineEvents_OnIterateEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_ConnectionPoint == null) {
          Init();
        }

        var pEventSinkHelper = new IPolylineEvents_SinkHelper();
        var dwCookie = 0;
        m_ConnectionPoint.Advise(pEventSinkHelper, out dwCookie);
        pEventSinkHelper.m_dwCookie = dwCookie;
        pEventSinkHelper.m_OnIterateDelegate = cb;
        m_aEventSinkHelpers.Add(pEventSinkHelper);
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// Matches on the OnIterate delegate. After the last helper is removed, both fields are null
    /// and a later add looks up the connection point again.
    /// </summary>
    public void remove_OnIterate(IPolylineEvents_OnIterateEventHandler cb)
    {
      bool lockTaken = false;
      try
      {
        System.Threading.Monitor.Enter(this, ref lockTaken);
        if (m_aEventSinkHelpers != null) {
          var count = m_aEventSinkHelpers.Count;
          var index = 0;
          if (0 < count)
          {
            do
            {
              var pEventSinkHelper = (IPolylineEvents_SinkHelper) m_aEventSinkHelpers[index];
              var onIterateDelegate = pEventSinkHelper.m_OnIterateDelegate;
              if (onIterateDelegate != null && onIterateDelegate.Equals(cb))
              {
                m_aEventSinkHelpers.RemoveAt(index);
                m_ConnectionPoint.Unadvise(pEventSinkHelper.m_dwCookie);
                // The count before RemoveAt decides the teardown, so a list of exactly one helper
                // is emptied and released.
                if (1 >= count) {
                  System.Runtime.InteropServices.Marshal.ReleaseComObject(
                    m_ConnectionPoint);
                  m_ConnectionPoint = null;
                  m_aEventSinkHelpers = null;
                }
                break;
              }
            } while (++index < count);
          }
        }
      }
      finally
      {
        if (lockTaken) {
          System.Threading.Monitor.Exit(this);
        }
      }
    }

    /// <summary>
    /// The cast throws InvalidCastException if the object lacks IConnectionPointContainer. The
    /// lookup is deferred until the first add.
    /// </summary>
    public IPolylineEvents_EventProvider(object container) {
      m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
    }

    /// <summary>
    /// Calls Release, then suppresses finalization for this provider.
    /// </summary>
    public void Dispose()
    {
      Release();
      System.GC.SuppressFinalize(this);
    }
  }
}

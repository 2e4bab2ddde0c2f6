using System;

namespace CADViewLib
{

  /// <summary>
  /// EventProvider implementation for ILayerEvents ComEvent interface
  /// </summary>
  internal sealed partial class ILayerEvents_EventProvider : ILayerEvents_Event, IDisposable
  {
    //Keeps a reference to the client's connectionpointcontainer interface so we can call FindConnectionPoint
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    // Keeps an arraylist of helper classes, where each instance contains the cookie
    //and the delegate added by the user
    private System.Collections.ArrayList m_aEventSinkHelpers;
    //Normal connectionpoint related stuff
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    // Sets up the connectionpoint for the event interface
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
      // This is the interface ID of the outgoing event interface, as FindConnectionPoint expects.
      System.Guid guid = new System.Guid(new byte[] { 206,185,194,148,116,118,81,65,176,245,243,156,176,55,158,181 });

      // If this throws, m_ConnectionPoint stays null and the next add repeats the lookup.
      m_ConnectionPointContainer.FindConnectionPoint(ref guid, out pCP);
      m_ConnectionPoint = pCP;

      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    public  void add_OnDraw(ILayerEvents_OnDrawEventHandler e)
    {
      // Adds and removes on one provider are serialised on the instance, so the list and the
      // connection point change together.
      lock(this)
      {
        // Init runs only while no connection point is held, which is when the list is null or
        // empty, so replacing the list in Init drops no sinks.
        if(m_ConnectionPoint == null)
          Init();

        //Construct the helper class and give it a reference to the users delegate
        ILayerEvents_SinkHelper pTempSinkHelper = new ILayerEvents_SinkHelper();

        //Store the cookie and the delegate
        int cookie;
        // Each add advises a separate sink with its own cookie, even for a delegate that is
        // already subscribed. Advise runs before the list Add, so if it throws, nothing is stored.
        m_ConnectionPoint.Advise((object)pTempSinkHelper, out cookie);
        pTempSinkHelper.m_dwCookie = cookie;
        pTempSinkHelper.m_OnDrawDelegate = e;
        m_aEventSinkHelpers.Add((object) pTempSinkHelper);
      }
    }
    public  void remove_OnDraw(ILayerEvents_OnDrawEventHandler e)
    {
      lock (this)
      {
        // The list is null before the first add and after the last removal, so a remove at those
        // times does nothing. A handler that matches no sink is ignored the same way.
        if (m_aEventSinkHelpers != null)
        {
          int numItems = m_aEventSinkHelpers.Count;
          for (int i = 0; i < numItems; i++)
          {
            ILayerEvents_SinkHelper pTempSinkHelper = (ILayerEvents_SinkHelper)m_aEventSinkHelpers[i];

            // Delegate Equals compares target and method, so a new delegate for the same method on
            // the same object still matches. Only the first matching sink is removed, so a handler
            // added twice needs two removes.
            if (pTempSinkHelper.m_OnDrawDelegate != null && pTempSinkHelper.m_OnDrawDelegate.Equals(e))
            {
              // Removing inside this for loop only works because break follows at once. The
              // entries after i shift down, and numItems no longer matches Count.
              m_aEventSinkHelpers.RemoveAt(i);
              // If Unadvise throws, the entry is already gone from the list and the release below
              // is skipped.
              m_ConnectionPoint.Unadvise(pTempSinkHelper.m_dwCookie);
              // numItems was read before RemoveAt, so a value of 1 here means the list is now
              // empty. The connection point is then released and both fields are reset, so the
              // next add runs Init again.
              if (numItems <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
    }
    public  void add_OnBoxPointProc(ILayerEvents_OnBoxPointProcEventHandler e)
    {
      lock(this)
      {
        if(m_ConnectionPoint == null)
          Init();

        //Construct the helper class and give it a reference to the users delegate
        ILayerEvents_SinkHelper pTempSinkHelper = new ILayerEvents_SinkHelper();

        //Store the cookie and the delegate
        int cookie;
        m_ConnectionPoint.Advise((object)pTempSinkHelper, out cookie);
        pTempSinkHelper.m_dwCookie = cookie;
        pTempSinkHelper.m_OnBoxPointProcDelegate = e;
        m_aEventSinkHelpers.Add((object) pTempSinkHelper);
      }
    }
    public  void remove_OnBoxPointProc(ILayerEvents_OnBoxPointProcEventHandler e)
    {
      lock (this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int numItems = m_aEventSinkHelpers.Count;
          for (int i = 0; i < numItems; i++)
          {
            ILayerEvents_SinkHelper pTempSinkHelper = (ILayerEvents_SinkHelper)m_aEventSinkHelpers[i];

            // One list holds the sinks for every event kind. Each sink carries only the delegate
            // its own add set, so this matches only OnBoxPointProc sinks, and release waits until
            // the last sink of any kind is gone.
            if (pTempSinkHelper.m_OnBoxPointProcDelegate != null && pTempSinkHelper.m_OnBoxPointProcDelegate.Equals(e))
            {
              m_aEventSinkHelpers.RemoveAt(i);
              m_ConnectionPoint.Unadvise(pTempSinkHelper.m_dwCookie);
              if (numItems <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
    }

    public ILayerEvents_EventProvider(object container)
    {
      // The cast throws if container is not a connection point container. No connection point is
      // looked up until the first add.
      m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
    }
    public void Dispose()
    {
      Release();
      GC.SuppressFinalize(this);
    }
  }
  /// <summary>
  /// EventProvider implementation for IVertexEvents ComEvent interface
  /// </summary>
  internal sealed partial class IVertexEvents_EventProvider : IVertexEvents_Event, IDisposable
  {
    //Keeps a reference to the client's connectionpointcontainer interface so we can call FindConnectionPoint
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    // Keeps an arraylist of helper classes, where each instance contains the cookie
    //and the delegate added by the user
    private System.Collections.ArrayList m_aEventSinkHelpers;
    //Normal connectionpoint related stuff
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    // Sets up the connectionpoint for the event interface
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
      // This is the interface ID of the vertex event interface passed to FindConnectionPoint. If
      // the lookup throws, the next add retries it.
      System.Guid guid = new System.Guid(new byte[] { 133,230,219,250,138,110,127,75,175,30,17,146,129,13,134,3 });

      m_ConnectionPointContainer.FindConnectionPoint(ref guid, out pCP);
      m_ConnectionPoint = pCP;

      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    public  void add_OnDraw(IVertexEvents_OnDrawEventHandler e)
    {
      lock(this)
      {
        if(m_ConnectionPoint == null)
          Init();

        //Construct the helper class and give it a reference to the users delegate
        IVertexEvents_SinkHelper pTempSinkHelper = new IVertexEvents_SinkHelper();

        //Store the cookie and the delegate
        int cookie;
        m_ConnectionPoint.Advise((object)pTempSinkHelper, out cookie);
        pTempSinkHelper.m_dwCookie = cookie;
        pTempSinkHelper.m_OnDrawDelegate = e;
        m_aEventSinkHelpers.Add((object) pTempSinkHelper);
      }
    }
    public  void remove_OnDraw(IVertexEvents_OnDrawEventHandler e)
    {
      lock (this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int numItems = m_aEventSinkHelpers.Count;
          for (int i = 0; i < numItems; i++)
          {
            IVertexEvents_SinkHelper pTempSinkHelper = (IVertexEvents_SinkHelper)m_aEventSinkHelpers[i];

            if (pTempSinkHelper.m_OnDrawDelegate != null && pTempSinkHelper.m_OnDrawDelegate.Equals(e))
            {
              m_aEventSinkHelpers.RemoveAt(i);
              m_ConnectionPoint.Unadvise(pTempSinkHelper.m_dwCookie);
              // numItems is the count before removal, so 1 means the last sink of either event
              // kind has just gone and the connection point is released.
              if (numItems <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
    }
    public  void add_OnBoxPointProc(IVertexEvents_OnBoxPointProcEventHandler e)
    {
      lock(this)
      {
        if(m_ConnectionPoint == null)
          Init();

        //Construct the helper class and give it a reference to the users delegate
        IVertexEvents_SinkHelper pTempSinkHelper = new IVertexEvents_SinkHelper();

        //Store the cookie and the delegate
        int cookie;
        m_ConnectionPoint.Advise((object)pTempSinkHelper, out cookie);
        pTempSinkHelper.m_dwCookie = cookie;
        pTempSinkHelper.m_OnBoxPointProcDelegate = e;
        m_aEventSinkHelpers.Add((object) pTempSinkHelper);
      }
    }
    public  void remove_OnBoxPointProc(IVertexEvents_OnBoxPointProcEventHandler e)
    {
      lock (this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int numItems = m_aEventSinkHelpers.Count;
          for (int i = 0; i < numItems; i++)
          {
            IVertexEvents_SinkHelper pTempSinkHelper = (IVertexEvents_SinkHelper)m_aEventSinkHelpers[i];

            // Only sinks created by add_OnBoxPointProc carry this delegate; OnDraw sinks are
            // skipped even though they share the list.
            if (pTempSinkHelper.m_OnBoxPointProcDelegate != null && pTempSinkHelper.m_OnBoxPointProcDelegate.Equals(e))
            {
              m_aEventSinkHelpers.RemoveAt(i);
              m_ConnectionPoint.Unadvise(pTempSinkHelper.m_dwCookie);
              if (numItems <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
    }

    public IVertexEvents_EventProvider(object container)
    {
      // The cast fails here, at construction, when container lacks IConnectionPointContainer,
      // rather than at the first add.
      m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
    }
    public void Dispose()
    {
      Release();
      GC.SuppressFinalize(this);
    }
  }
  /// <summary>
  /// EventProvider implementation for IEllipseEvents ComEvent interface
  /// </summary>
  internal sealed partial class IEllipseEvents_EventProvider : IEllipseEvents_Event, IDisposable
  {
    //Keeps a reference to the client's connectionpointcontainer interface so we can call FindConnectionPoint
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    // Keeps an arraylist of helper classes, where each instance contains the cookie
    //and the delegate added by the user
    private System.Collections.ArrayList m_aEventSinkHelpers;
    //Normal connectionpoint related stuff
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    // Sets up the connectionpoint for the event interface
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
      // This is the interface ID of the ellipse event interface passed to FindConnectionPoint. If
      // the lookup throws, the next add retries it.
      System.Guid guid = new System.Guid(new byte[] { 141,220,230,248,99,121,223,67,135,71,172,41,0,115,89,69 });

      m_ConnectionPointContainer.FindConnectionPoint(ref guid, out pCP);
      m_ConnectionPoint = pCP;

      m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    public  void add_OnDraw(IEllipseEvents_OnDrawEventHandler e)
    {
      lock(this)
      {
        if(m_ConnectionPoint == null)
          Init();

        //Construct the helper class and give it a reference to the users delegate
        IEllipseEvents_SinkHelper pTempSinkHelper = new IEllipseEvents_SinkHelper();

        //Store the cookie and the delegate
        int cookie;
        // Advise comes before the list Add, so a failed Advise leaves no entry behind.
        m_ConnectionPoint.Advise((object)pTempSinkHelper, out cookie);
        pTempSinkHelper.m_dwCookie = cookie;
        pTempSinkHelper.m_OnDrawDelegate = e;
        m_aEventSinkHelpers.Add((object) pTempSinkHelper);
      }
    }
    public  void remove_OnDraw(IEllipseEvents_OnDrawEventHandler e)
    {
      lock (this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int numItems = m_aEventSinkHelpers.Count;
          for (int i = 0; i < numItems; i++)
          {
            IEllipseEvents_SinkHelper pTempSinkHelper = (IEllipseEvents_SinkHelper)m_aEventSinkHelpers[i];

            if (pTempSinkHelper.m_OnDrawDelegate != null && pTempSinkHelper.m_OnDrawDelegate.Equals(e))
            {
              m_aEventSinkHelpers.RemoveAt(i);
              m_ConnectionPoint.Unadvise(pTempSinkHelper.m_dwCookie);
              // numItems is the count before removal, so 1 means the last sink of any of the three
              // kinds has just gone.
              if (numItems <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
    }
    public  void add_OnBoxPointProc(IEllipseEvents_OnBoxPointProcEventHandler e)
    {
      lock(this)
      {
        if(m_ConnectionPoint == null)
          Init();

        //Construct the helper class and give it a reference to the users delegate
        IEllipseEvents_SinkHelper pTempSinkHelper = new IEllipseEvents_SinkHelper();

        //Store the cookie and the delegate
        int cookie;
        m_ConnectionPoint.Advise((object)pTempSinkHelper, out cookie);
        pTempSinkHelper.m_dwCookie = cookie;
        pTempSinkHelper.m_OnBoxPointProcDelegate = e;
        m_aEventSinkHelpers.Add((object) pTempSinkHelper);
      }
    }
    public  void remove_OnBoxPointProc(IEllipseEvents_OnBoxPointProcEventHandler e)
    {
      lock (this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int numItems = m_aEventSinkHelpers.Count;
          for (int i = 0; i < numItems; i++)
          {
            IEllipseEvents_SinkHelper pTempSinkHelper = (IEllipseEvents_SinkHelper)m_aEventSinkHelpers[i];

            if (pTempSinkHelper.m_OnBoxPointProcDelegate != null && pTempSinkHelper.m_OnBoxPointProcDelegate.Equals(e))
            {
              m_aEventSinkHelpers.RemoveAt(i);
              m_ConnectionPoint.Unadvise(pTempSinkHelper.m_dwCookie);
              if (numItems <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
    }
    public  void add_OnIterate(IEllipseEvents_OnIterateEventHandler e)
    {
      lock(this)
      {
        if(m_ConnectionPoint == null)
          Init();

        //Construct the helper class and give it a reference to the users delegate
        IEllipseEvents_SinkHelper pTempSinkHelper = new IEllipseEvents_SinkHelper();

        //Store the cookie and the delegate
        int cookie;
        m_ConnectionPoint.Advise((object)pTempSinkHelper, out cookie);
        pTempSinkHelper.m_dwCookie = cookie;
        pTempSinkHelper.m_OnIterateDelegate = e;
        m_aEventSinkHelpers.Add((object) pTempSinkHelper);
      }
    }
    public  void remove_OnIterate(IEllipseEvents_OnIterateEventHandler e)
    {
      lock (this)
      {
        if (m_aEventSinkHelpers != null)
        {
          int numItems = m_aEventSinkHelpers.Count;
          // The list mixes OnDraw, OnBoxPointProc and OnIterate sinks. Only sinks whose OnIterate
          // delegate is set can match, and break after RemoveAt keeps the stale numItems bound
          // from indexing past the end.
          for (int i = 0; i < numItems; i++)
          {
            IEllipseEvents_SinkHelper pTempSinkHelper = (IEllipseEvents_SinkHelper)m_aEventSinkHelpers[i];

            if (pTempSinkHelper.m_OnIterateDelegate != null && pTempSinkHelper.m_OnIterateDelegate.Equals(e))
            {
              m_aEventSinkHelpers.RemoveAt(i);
              // If Unadvise throws, the entry is already removed and the connection point is not
              // released.
              m_ConnectionPoint.Unadvise(pTempSinkHelper.m_dwCookie);
              if (numItems <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
              }
              break;
            }
          }
        }
      }
    }

    public IEllipseEvents_EventProvider(object container)
    {
      m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
    }
    public void Dispose()
    {
      Release();
      GC.SuppressFinalize(this);
    }
  }
}

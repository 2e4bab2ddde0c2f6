/*
 * Bridges COM connection-point events to .NET delegates for the OnDraw, OnBoxPointProc and
 * OnIterate events. The constructor only stores the container; the first add_ call runs Init,
 * which looks up one connection point and creates the sink list that every add_ and remove_ method
 * shares under a lock on the instance. Each add_ advises a fresh IArcEvents_SinkHelper holding one
 * delegate and its cookie, and each remove_ finds the first matching sink, unadvises it, and tears
 * the connection point down when it held the last sink, so a later add_ starts over through Init.
 */
namespace CADViewLib
{
	public partial interface IArcEvents_Event
	{
		/// <summary>
		/// Each add_/remove_ pair uses the same dispatch id, so the id identifies the event rather
		/// than the accessor.
		/// </summary>
		[global::System.Runtime.InteropServices.DispIdAttribute(1)]
		void add_OnDraw(global::CADViewLib.IArcEvents_OnDrawEventHandler handler);

		[global::System.Runtime.InteropServices.DispIdAttribute(1)]
		void remove_OnDraw(global::CADViewLib.IArcEvents_OnDrawEventHandler handler);

		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		void add_OnBoxPointProc(global::CADViewLib.IArcEvents_OnBoxPointProcEventHandler handler);

		[global::System.Runtime.InteropServices.DispIdAttribute(2)]
		void remove_OnBoxPointProc(global::CADViewLib.IArcEvents_OnBoxPointProcEventHandler handler);

		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		void add_OnIterate(global::CADViewLib.IArcEvents_OnIterateEventHandler handler);

		[global::System.Runtime.InteropServices.DispIdAttribute(3)]
		void remove_OnIterate(global::CADViewLib.IArcEvents_OnIterateEventHandler handler);
	}






	// OK: Event provider class
	internal sealed partial class IArcEvents_EventProvider : global::CADViewLib.IArcEvents_Event, global::System.IDisposable
	{
		/// <summary>
		/// Taken from the constructor argument by cast, so an object that does not implement the
		/// container interface fails there rather than at the first subscription.
		/// </summary>
		private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Holds IArcEvents_SinkHelper instances in subscription order; it is null before Init and
		/// again after the last sink is removed.
		/// </summary>
		private global::System.Collections.ArrayList m_aEventSinkHelpers;
		/// <summary>
		/// Null both before the first subscription and after the last unsubscription, which is the
		/// signal every add_ method uses to call Init.
		/// </summary>
		private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
		/// <summary>
		/// Must run before any Advise, since it creates both the connection point and the sink list
		/// that the add_ methods write to.
		/// </summary>
		private void Init()
		{
			global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
			// The interface id passed to FindConnectionPoint to select which outgoing interface to
			// connect to.
			global::System.Guid CONNECTION_POINT_IID = new global::System.Guid(new byte[] {51, 219, 63, 57, 102, 124, 49, 75, 163, 200, 91, 114, 79, 76, 43, 121});
			m_ConnectionPointContainer.FindConnectionPoint(ref CONNECTION_POINT_IID, out pConnectionPoint);
			m_ConnectionPoint = (global::System.Runtime.InteropServices.ComTypes.IConnectionPoint) pConnectionPoint;
			m_aEventSinkHelpers = new global::System.Collections.ArrayList();
		}

		/// <summary>
		/// Adding the same handler twice advises two separate sinks, so the handler must also be
		/// removed twice to stop all calls.
		/// </summary>
		public void add_OnDraw(global::CADViewLib.IArcEvents_OnDrawEventHandler handler)
		{
            //判断m_ConnectionPoint为空然后调用Init使其不为空  
			//获得串行锁，上锁后不允许其他线程进入  
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				//创建事件接收器  
				global::CADViewLib.IArcEvents_SinkHelper oSink = new global::CADViewLib.IArcEvents_SinkHelper();
				int cookie;
				//对m_ConnectionPoint设置了接收器,得到了该次连接的cookie  
				m_ConnectionPoint.Advise(oSink, out cookie);
				//把cookie交给事件接收器保存，是为了要把该次连接断开时要使用cookie  
				oSink.m_dwCookie = cookie;
				//接收器中也保存事件委托。这样当接收器截获消息时，知道有事件发生，  
				//就调用事件响应函数  
				oSink.m_OnDrawDelegate = handler;
				//将该近接收器加入本类的接收器集合  
				m_aEventSinkHelpers.Add(oSink);
			}
		}

		/// <summary>
		/// Only the first sink whose OnDraw delegate equals the handler is removed; delegate
		/// equality compares target and method, so a new delegate for the same method still
		/// matches.
		/// </summary>
		public void remove_OnDraw(global::CADViewLib.IArcEvents_OnDrawEventHandler handler)
		{
			//获得串行锁，上锁后不允许其他线程进入  
			lock (this)
			{

				//如果该事件的接收器集合存在  
				if (m_aEventSinkHelpers != null)
				{
					// The count is read before RemoveAt, but the loop breaks right after a
					// removal, so the shifted list is never indexed with the stale count.
					int helperCount = m_aEventSinkHelpers.Count;
					for (int n = 0; n < helperCount; ++n)
					{
						//查找删除的事件的接收器  
						global::CADViewLib.IArcEvents_SinkHelper oSink = (global::CADViewLib.IArcEvents_SinkHelper)m_aEventSinkHelpers[n];
						//判断是否是要删除的事件的接收器  
						if (oSink.m_OnDrawDelegate != null && oSink.m_OnDrawDelegate.Equals(handler))
						{
							//从本类的接收器集合删除相应接收器  
							m_aEventSinkHelpers.RemoveAt(n);
							//断开事件接收  
							m_ConnectionPoint.Unadvise(oSink.m_dwCookie);

							//如果该次连接是最后一个，则释放相应的COM资源，防止资源的浪费  
							if (helperCount == 1)
							{
								// Reached only when the list held a single sink; the connection
								// point is released and both fields are nulled, so the next add_
								// goes through Init again.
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

		/// <summary>
		/// Follows the same steps as add_OnDraw but stores the delegate in the sink's
		/// OnBoxPointProc slot, so each sink serves one event only.
		/// </summary>
		public void add_OnBoxPointProc(global::CADViewLib.IArcEvents_OnBoxPointProcEventHandler handler)
		{
            //判断m_ConnectionPoint为空然后调用Init使其不为空  
			//获得串行锁，上锁后不允许其他线程进入  
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				//创建事件接收器  
				global::CADViewLib.IArcEvents_SinkHelper oSink = new global::CADViewLib.IArcEvents_SinkHelper();
				int cookie;
				//对m_ConnectionPoint设置了接收器,得到了该次连接的cookie  
				m_ConnectionPoint.Advise(oSink, out cookie);
				//把cookie交给事件接收器保存，是为了要把该次连接断开时要使用cookie  
				oSink.m_dwCookie = cookie;
				//接收器中也保存事件委托。这样当接收器截获消息时，知道有事件发生，  
				//就调用事件响应函数  
				oSink.m_OnBoxPointProcDelegate = handler;
				//将该近接收器加入本类的接收器集合  
				m_aEventSinkHelpers.Add(oSink);
			}
		}

		/// <summary>
		/// Matches only sinks whose OnBoxPointProc slot is set, so a sink created by another add_
		/// method is never removed here even if it holds the same target.
		/// </summary>
		public void remove_OnBoxPointProc(global::CADViewLib.IArcEvents_OnBoxPointProcEventHandler handler)
		{
			//获得串行锁，上锁后不允许其他线程进入  
			lock (this)
			{

				//如果该事件的接收器集合存在  
				if (m_aEventSinkHelpers != null)
				{
					int helperCount = m_aEventSinkHelpers.Count;
					for (int n = 0; n < helperCount; ++n)
					{
						//查找删除的事件的接收器  
						global::CADViewLib.IArcEvents_SinkHelper oSink = (global::CADViewLib.IArcEvents_SinkHelper)m_aEventSinkHelpers[n];
						//判断是否是要删除的事件的接收器  
						if (oSink.m_OnBoxPointProcDelegate != null && oSink.m_OnBoxPointProcDelegate.Equals(handler))
						{
							//从本类的接收器集合删除相应接收器  
							m_aEventSinkHelpers.RemoveAt(n);
							//断开事件接收  
							m_ConnectionPoint.Unadvise(oSink.m_dwCookie);

							//如果该次连接是最后一个，则释放相应的COM资源，防止资源的浪费  
							if (helperCount == 1)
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

		/// <summary>
		/// As with the other add_ methods, one sink and one cookie per call; the cookie kept on the
		/// sink is what remove_OnIterate hands back to Unadvise.
		/// </summary>
		public void add_OnIterate(global::CADViewLib.IArcEvents_OnIterateEventHandler handler)
		{
            //判断m_ConnectionPoint为空然后调用Init使其不为空  
			//获得串行锁，上锁后不允许其他线程进入  
			lock (this)
			{
				if (m_ConnectionPoint == null)
				{
					Init();
				}
				//创建事件接收器  
				global::CADViewLib.IArcEvents_SinkHelper oSink = new global::CADViewLib.IArcEvents_SinkHelper();
				int cookie;
				//对m_ConnectionPoint设置了接收器,得到了该次连接的cookie  
				m_ConnectionPoint.Advise(oSink, out cookie);
				//把cookie交给事件接收器保存，是为了要把该次连接断开时要使用cookie  
				oSink.m_dwCookie = cookie;
				//接收器中也保存事件委托。这样当接收器截获消息时，知道有事件发生，  
				//就调用事件响应函数  
				oSink.m_OnIterateDelegate = handler;
				//将该近接收器加入本类的接收器集合  
				m_aEventSinkHelpers.Add(oSink);
			}
		}

		/// <summary>
		/// If no sink matches, or the list is already null, the call does nothing and raises no
		/// error.
		/// </summary>
		public void remove_OnIterate(global::CADViewLib.IArcEvents_OnIterateEventHandler handler)
		{
			//获得串行锁，上锁后不允许其他线程进入  
			lock (this)
			{

				//如果该事件的接收器集合存在  
				if (m_aEventSinkHelpers != null)
				{
					int helperCount = m_aEventSinkHelpers.Count;
					for (int n = 0; n < helperCount; ++n)
					{
						//查找删除的事件的接收器  
						global::CADViewLib.IArcEvents_SinkHelper oSink = (global::CADViewLib.IArcEvents_SinkHelper)m_aEventSinkHelpers[n];
						//判断是否是要删除的事件的接收器  
						if (oSink.m_OnIterateDelegate != null && oSink.m_OnIterateDelegate.Equals(handler))
						{
							//从本类的接收器集合删除相应接收器  
							m_aEventSinkHelpers.RemoveAt(n);
							//断开事件接收  
							m_ConnectionPoint.Unadvise(oSink.m_dwCookie);

							//如果该次连接是最后一个，则释放相应的COM资源，防止资源的浪费  
							if (helperCount == 1)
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


		/// <summary>   
		/// 构造函数  
		/// </summary>   
		public IArcEvents_EventProvider(object controlObj)
		{
			// No COM lookup happens here; it is deferred until the first subscription.
			m_ConnectionPointContainer = (global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)controlObj;
		}
		#region IDisposable Members
		/// <summary>
		/// Calls Release and then suppresses finalization, so cleanup is not repeated by the
		/// garbage collector after an explicit Dispose.
		/// </summary>
		public void Dispose()
		{
			//释放相应的资源  
			Release();
			//阻止GC调用析构函数释放  
			System.GC.SuppressFinalize(this);
		}
		#endregion
	}
}

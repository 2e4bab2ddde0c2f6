using System;
using System.ComponentModel;
using TwinCAT.Ads;


namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// Informations about a variable which is added to the ValueChange-Event
    /// </summary>
    public class TcAdsNotificationItem
    {
        /// <summary>
        /// PLC Object to identify the connection 
        /// </summary>
        public object ConnectionTag { get; set; }

        /// <summary>
        /// Cycle time for Notification
        /// </summary>
        public int CycleTime { get; set; }

        /// <summary>
        /// Symbolic PLC variable name
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// TwinCAT AdsNotificationEventArgs;
        /// </summary>
        public AdsNotificationEventArgs NotificationEventArgs { get; set; }

        /// <summary>
        /// TwinCAT AdsNotification Handle
        /// </summary>
        public int NotificationHandle { get; set; }

        /// <summary>
        /// PLC Object 
        /// </summary>
        public object PlcObject { get; set; }

        /// <summary>
        /// TwinCAT Symbol Item
        /// </summary>
        public ITcAdsSymbol Symbol { get; set; }

        /// <summary>
        /// Transition mode for Notification
        /// </summary>
        public AdsTransMode TransMode { get; set; }

        /// <summary>
        /// Reference to a user control 
        /// </summary>
        public object UserControl { get; set; }

        /// <summary>
        /// Event Notification handler
        /// </summary>
        public TcPlcValueChangedEventHandler ValueChangedEvent { get; set; }

        /// <summary>
        /// Hidden from property grids; exists only to give ToString a readable label without
        /// exposing it as an editable property.
        /// </summary>
        [Browsable(false)]
        public virtual string Text
        {
            // Uses the runtime type name, so a subclass shows its own name, e.g.
            // "TcAdsNotificationItem Name=MAIN.bStart"; a null Name leaves the part after "="
            // empty.
            get { return string.Format("{0} Name={1}", GetType().Name, Name); }
        }


        /// <summary>
        /// Initializes a new instance of the <see cref="TcAdsNotificationItem"/> class.
        /// </summary>
        public TcAdsNotificationItem()
        {
            
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TcAdsNotificationItem"/> class.
        /// </summary>
        /// <param name="plcVarName">Name of the plc var.</param>
        /// <param name="plcVarHandler">The plc eventhandler.</param>
        /// <param name="cycleTime">The cycle time.</param>
        /// <param name="transMode">The trans mode.</param>
        /// <param name="plcConnectionTag">The PLC-Connection tag.</param>
        public TcAdsNotificationItem(string plcVarName, TcPlcValueChangedEventHandler plcVarHandler, int cycleTime, AdsTransMode transMode, object plcConnectionTag)
            : this(null, plcVarName, plcVarHandler, cycleTime, transMode, 0, null, plcConnectionTag)
        {

        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TcAdsNotificationItem"/> class.
        /// </summary>
        /// <param name="userControl">The Usercontrol.</param>
        /// <param name="plcVarName">Name of the plc var.</param>
        /// <param name="plcVarHandler">The plc eventhandler.</param>
        /// <param name="cycleTime">The cycle time.</param>
        /// <param name="transMode">The trans mode.</param>
        /// <param name="plcConnectionTag">The PLC-Connection tag.</param>
        public TcAdsNotificationItem(object userControl, string plcVarName, TcPlcValueChangedEventHandler plcVarHandler, int cycleTime, AdsTransMode transMode, object plcConnectionTag)
            : this(userControl, plcVarName, plcVarHandler, cycleTime, transMode, 0, null, plcConnectionTag)
        {
            
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TcAdsNotificationItem"/> class.
        /// </summary>
        /// <param name="userControl">The Usercontrol.</param>
        /// <param name="plcVarName">Name of the plc var.</param>
        /// <param name="plcVarHandler">The plc eventhandler.</param>
        /// <param name="cycleTime">The cycle time.</param>
        /// <param name="transMode">The trans mode.</param>
        /// <param name="plcVarHandle">The plc var handle.</param>
        /// <param name="plcVarSymbol">The  PLC-Symbol (optional).</param>
        /// <param name="plcConnectionTag">The PLC-Connection tag.</param>
        public TcAdsNotificationItem(object userControl, string plcVarName, TcPlcValueChangedEventHandler plcVarHandler, int cycleTime, AdsTransMode transMode, int plcVarHandle, ITcAdsSymbol plcVarSymbol, object plcConnectionTag)
        {
            // Every overload funnels here; the shorter ones pass a notification handle of 0 and no
            // symbol, so callers must fill NotificationHandle and Symbol once the subscription
            // exists.
            UserControl = userControl;
            Name = plcVarName;
            ValueChangedEvent = plcVarHandler;
            CycleTime = cycleTime;
            TransMode = transMode;
            // Zero means no handle has been assigned yet through the shorter constructors; the
            // value is stored as given and never checked here.
            NotificationHandle = plcVarHandle;
            Symbol = plcVarSymbol;
            // The tag is only stored, never inspected, so any object may serve to tell connections
            // apart.
            ConnectionTag = plcConnectionTag;
        }

        /// <summary>
        /// Delegates to the virtual Text so subclasses that override Text change what lists and
        /// debuggers display.
        /// </summary>
        public override string ToString()
        {
            return Text;
        }
    }
}

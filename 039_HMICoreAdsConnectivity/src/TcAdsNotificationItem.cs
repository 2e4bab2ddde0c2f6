#region Using Directives
using System;
using TwinCAT.Ads;
#endregion

namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// Item that has been added to notifications
    /// </summary>
    public class TcAdsNotificationItem
    {
        #region Contructors
        /// <summary>
        /// Default constructor
        /// </summary>
        public TcAdsNotificationItem()
        {
            
        }

        /// <summary>
        /// Symbol-based registration: index group, index offset, size and handle are left at 0 and
        /// data type and bit indices at null, so the address must come from the symbol name.
        /// </summary>
        public TcAdsNotificationItem(string plcVarName, TcAdsValueChangedEventHandler plcVarHandler, int cycleTime, AdsTransMode transMode, object connectionTag)
        {
            // Passes null for datatype with no args, so Args ends up null here, not an empty
            // array.
            OnCreateTcAdsNotificationItem(plcVarName, plcVarHandler, cycleTime, transMode, 0, 0, 0, 0, connectionTag, false, null);
        }

        /// <summary>
        /// Same as the symbol-only constructor but lets the caller keep the notification alive
        /// through NotDisconnect.
        /// </summary>
        public TcAdsNotificationItem(string plcVarName, TcAdsValueChangedEventHandler plcVarHandler, int cycleTime, AdsTransMode transMode, object connectionTag, bool notDisconnect)
        {
            OnCreateTcAdsNotificationItem(plcVarName, plcVarHandler, cycleTime, transMode, 0, 0, 0, 0, connectionTag, notDisconnect, null);
        }

        /// <summary>
        /// Address-based registration: the symbol name is set to an empty string and the connection
        /// tag to null, so code that needs a name or tag must not rely on them for items built this
        /// way.
        /// </summary>
        public TcAdsNotificationItem(long indexGroup, long indexOffset, TcAdsValueChangedEventHandler plcVarHandler, int cycleTime, AdsTransMode transMode, int size, Type datatype, params int[] args)
        {
            // Handle starts at 0; NotificationHandle is a settable property, so a value assigned
            // later replaces it.
            OnCreateTcAdsNotificationItem("", plcVarHandler, cycleTime, transMode, 0, indexGroup, indexOffset, size, null, false, datatype, args);
        }

        /// <summary>
        /// Address-based variant that also sets NotDisconnect; the parameter order differs from the
        /// symbol variants, with notDisconnect before datatype.
        /// </summary>
        public TcAdsNotificationItem(long indexGroup, long indexOffset, TcAdsValueChangedEventHandler plcVarHandler, int cycleTime, AdsTransMode transMode, int size, bool notDisconnect, Type datatype, params int[] args)
        {
            OnCreateTcAdsNotificationItem("", plcVarHandler, cycleTime, transMode, 0, indexGroup, indexOffset, size, null, notDisconnect, datatype, args);
        }
        
        /// <summary>
        /// Full form taking both a symbol name and a raw address plus an existing handle;
        /// NotDisconnect is forced to false.
        /// </summary>
        public TcAdsNotificationItem(string plcVarName, TcAdsValueChangedEventHandler plcVarHandler, int cycleTime, AdsTransMode transMode, int plcVarHandle, long indexGroup, long indexOffset, int size, object connectionTag, Type datatype, params int[] args)
        {
            OnCreateTcAdsNotificationItem(plcVarName, plcVarHandler, cycleTime, transMode, plcVarHandle, indexGroup, indexOffset, size, connectionTag, false, datatype, args);
        }

        /// <summary>
        /// Only constructor that sets every field directly; the others are shortcuts into the same
        /// virtual method.
        /// </summary>
        public TcAdsNotificationItem(string plcVarName, TcAdsValueChangedEventHandler plcVarHandler, int cycleTime, AdsTransMode transMode, int plcVarHandle, long indexGroup, long indexOffset, int size, object connectionTag, bool notDisconnect, Type datatype, params int[] args)
        {
            OnCreateTcAdsNotificationItem(plcVarName, plcVarHandler, cycleTime, transMode, plcVarHandle, indexGroup, indexOffset, size, connectionTag, notDisconnect, datatype, args);
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Method for saving information about new notificaiton item
        /// </summary>
        /// <param name="plcVarName">Plc variable name</param>
        /// <param name="plcVarHandler">Plc event handler</param>
        /// <param name="cycleTime">Notification tcycle time</param>
        /// <param name="transMode">Transmission mode</param>
        /// <param name="plcVarHandle">Plc variable notification handle</param>
        /// <param name="indexGroup">Index group</param>
        /// <param name="indexOffset">Index offset</param>
        /// <param name="size">Plc variable size</param>
        /// <param name="connectionTag">Connection tag needed for UI</param>
        /// <param name="notDisconnect">indicates if should not disconnect (for visu)</param>
        /// <param name="datatype">Plc variable type</param>
        /// <param name="args">Quick access for bit indices</param>
        protected virtual void OnCreateTcAdsNotificationItem(string plcVarName, 
                                                            TcAdsValueChangedEventHandler plcVarHandler, 
                                                            int cycleTime, 
                                                            AdsTransMode transMode, 
                                                            int plcVarHandle, 
                                                            long indexGroup, 
                                                            long indexOffset, 
                                                            int size, 
                                                            object connectionTag,
                                                            bool notDisconnect,
                                                            Type datatype,                                                            
                                                            params int[] args)
        {
            // The virtual method is called from constructors, so an override runs before a derived
            // class's own constructor body and field initializers have finished.
            SymbolName = plcVarName;
            ValueChangedEvent = plcVarHandler;
            CycleTime = cycleTime;
            TransMode = transMode;
            NotificationHandle = plcVarHandle;
            ConnectionTag = connectionTag;
            NotDisconnect = notDisconnect;
            // Index group and offset are stored as long even though the handle and size are int.
            IndexGroup = indexGroup;
            IndexOffset = indexOffset;
            Size = size;
            DataType = datatype;
            // When no bit indices are passed to a params overload, args is an empty array, not
            // null.
            Args = args;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Plc variable name
        /// </summary>
        public string SymbolName { get; set; }

        /// <summary>
        /// Index group
        /// </summary>
        public long IndexGroup { get; set; }
        
        /// <summary>
        /// Index offset
        /// </summary>
        public long IndexOffset { get; set; }

        /// <summary>
        /// Plc variable size
        /// </summary>
        public int Size { get; set; }

        /// <summary>
        /// Plc variable type
        /// </summary>
        public Type DataType { get; set; }

        /// <summary>
        /// Quick access for bit indices
        /// </summary>
        public int[] Args { get; set; }

        /// <summary>
        /// Transmission mode
        /// </summary>
        public AdsTransMode TransMode { get; set; }

        /// <summary>
        /// Notification cycle time
        /// </summary>
        public int CycleTime { get; set; }

        /// <summary>
        /// Notification handle
        /// </summary>
        public int NotificationHandle { get; set; }

        /// <summary>
        /// Notification event arguments
        /// </summary>
        public AdsNotificationExEventArgs NotificationEventArgs { get; set; }

        /// <summary>
        /// Plc variable structure
        /// </summary>
        public object PlcObject { get; set; }
        
        /// <summary>
        /// Plc event handel
        /// </summary>
        public TcAdsValueChangedEventHandler ValueChangedEvent { get; set; }
        
        /// <summary>
        /// Connection tag
        /// </summary>
        public object ConnectionTag { get; set; }

        /// <summary>
        /// Indicates that notification should not be disconected if visu is still in foreground (visu disposed)
        /// </summary>
        public bool NotDisconnect { get; set; }
        #endregion
    }
}

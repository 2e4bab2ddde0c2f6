// Stand-in for the TwinCAT.Ads library: exceptions and the event arguments/delegates of TcAdsClient
// (change notifications, ADS state, router state).
using System;
using System.Runtime.Serialization;

namespace TwinCAT.Ads
{
    [Serializable]
    public class AdsException : Exception
    {
        public AdsException(string message) : base(message) { }
        public AdsException(string message, Exception inner) : base(message, inner) { }
        protected AdsException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class AdsErrorException : AdsException
    {
        public AdsErrorException(string message, AdsErrorCode errorCode) : base(message)
        {
            ErrorCode = errorCode;
        }

        /// <summary>An error of the PLC or router, with the message text "Ads-Error 0x710 : ...".</summary>
        internal AdsErrorException(AdsErrorCode errorCode, string text) : base("Ads-Error 0x" + ((int)errorCode).ToString("X") + " : " + text)
        {
            ErrorCode = errorCode;
        }

        protected AdsErrorException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        public AdsErrorCode ErrorCode { get; }
    }

    public class AdsNotificationExEventArgs : EventArgs
    {
        internal AdsNotificationExEventArgs(long timeStamp, object userData, int handle, object value)
        {
            TimeStamp = timeStamp;
            UserData = userData;
            NotificationHandle = handle;
            Value = value;
        }

        public long TimeStamp { get; }
        public object UserData { get; }
        public int NotificationHandle { get; }
        public object Value { get; }
    }

    public class AdsNotificationEventArgs : EventArgs
    {
        internal AdsNotificationEventArgs(long timeStamp, object userData, int handle, int length, int offset, AdsStream stream)
        {
            TimeStamp = timeStamp;
            UserData = userData;
            NotificationHandle = handle;
            Length = length;
            Offset = offset;
            DataStream = stream;
        }

        public long TimeStamp { get; }
        public object UserData { get; }
        public int NotificationHandle { get; }
        public int Length { get; }
        public int Offset { get; }
        public AdsStream DataStream { get; }
    }

    public class AdsStateChangedEventArgs : EventArgs
    {
        internal AdsStateChangedEventArgs(StateInfo state)
        {
            State = state;
        }

        public StateInfo State { get; }
    }

    public class AmsRouterNotificationEventArgs : EventArgs
    {
        internal AmsRouterNotificationEventArgs(AmsRouterState state)
        {
            State = state;
        }

        public AmsRouterState State { get; }
    }

    public delegate void AdsNotificationExEventHandler(object sender, AdsNotificationExEventArgs e);
    public delegate void AdsNotificationEventHandler(object sender, AdsNotificationEventArgs e);
    public delegate void AdsStateChangedEventHandler(object sender, AdsStateChangedEventArgs e);
    public delegate void AmsRouterNotificationEventHandler(object sender, AmsRouterNotificationEventArgs e);
}

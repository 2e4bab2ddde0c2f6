/*
 * Declares the handler signature for PLC value-change notifications, carrying the sender and the
 * notification item.
 */
using TwinCAT.Ads;

namespace HMI.Core.AdsConnectivity
{
    public delegate void TcPlcValueChangedEventHandler(object sender, TcAdsNotificationItem notificationItem);
}

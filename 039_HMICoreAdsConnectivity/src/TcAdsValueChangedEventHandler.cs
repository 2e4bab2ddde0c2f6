using TwinCAT.Ads;

namespace HMI.Core.AdsConnectivity
{
    /// <summary>
    /// Event handler for when a notification is generated
    /// </summary>
    public delegate void TcAdsValueChangedEventHandler(object sender, TcAdsNotificationItem notificationItem);
}

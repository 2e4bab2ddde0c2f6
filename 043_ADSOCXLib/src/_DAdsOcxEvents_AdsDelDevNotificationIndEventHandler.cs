/*
 * Handler signature for DispId 10, receiving invoke id and notification handle.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsDelDevNotificationIndEventHandler(int nInvokeId, int hDeviceNotification);
}

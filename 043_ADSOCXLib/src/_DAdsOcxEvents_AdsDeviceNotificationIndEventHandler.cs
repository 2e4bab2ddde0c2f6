/*
 * Handler for DispId 12; pNotification stays a by-reference short beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsDeviceNotificationIndEventHandler(int nInvokeId, int hDeviceNotification, int cbLength, ref short pNotification);
}

/*
 * Handler delegate mirroring DispId 9's parameters; ComVisible(false) keeps it out of COM.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsAddDevNotificationConfEventHandler(int nInvokeId, int nResult, int hNotification);
}

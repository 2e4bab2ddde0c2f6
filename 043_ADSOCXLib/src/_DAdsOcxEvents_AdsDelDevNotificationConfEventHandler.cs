/*
 * Handler signature for DispId 11, receiving invoke id and result.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsDelDevNotificationConfEventHandler(int nInvokeId, int nResult);
}

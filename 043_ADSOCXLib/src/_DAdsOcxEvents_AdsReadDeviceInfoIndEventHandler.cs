/*
 * Handler signature for DispId 6, whose only argument is nInvokeId.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadDeviceInfoIndEventHandler(int nInvokeId);
}

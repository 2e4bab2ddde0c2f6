/*
 * Handler for DispId 5, receiving the result and both state values as ints.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadStateConfEventHandler(int nInvokeId, int nResult, int nAdsState, int nDeviceState);
}

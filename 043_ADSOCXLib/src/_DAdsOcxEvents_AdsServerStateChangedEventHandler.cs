/*
 * Handler for DispId 33, where nAdsState is typed ADSSTATE, not int.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsServerStateChangedEventHandler(ADSSTATE nAdsState, int nDeviceState);
}

/*
 * Handler for DispId 3; pData is a by-reference short beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsWriteControlIndEventHandler(int nInvokeId, int nAdsState, int nDeviceState, int cbLength, ref short pData);
}

/*
 * Handler for DispId 23, delivering a by-reference double beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadDoubleConfEventHandler(int nInvokeId, int nResult, int cbLength, ref double pData);
}

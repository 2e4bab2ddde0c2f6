/*
 * Handler for DispId 28, delivering a by-reference float beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadSingleConfEventHandler(int nInvokeId, int nResult, int cbLength, ref float pData);
}

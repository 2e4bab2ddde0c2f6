/*
 * Handler for DispId 21, delivering a by-reference int beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadLongConfEventHandler(int nInvokeId, int nResult, int cbLength, ref int pData);
}

/*
 * Handler for DispId 22, delivering a by-reference short beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadIntegerConfEventHandler(int nInvokeId, int nResult, int cbLength, ref short pData);
}

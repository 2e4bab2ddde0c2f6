/*
 * Handler for DispId 19: invoke id, index group, offset and length.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadDoubleIndEventHandler(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength);
}

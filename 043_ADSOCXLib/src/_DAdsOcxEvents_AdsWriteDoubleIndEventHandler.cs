/*
 * Handler for DispId 15; pData is a by-reference double passed beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsWriteDoubleIndEventHandler(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref double pData);
}

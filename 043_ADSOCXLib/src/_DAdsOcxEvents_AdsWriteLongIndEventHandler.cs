/*
 * Handler for DispId 13; pData is a by-reference int beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsWriteLongIndEventHandler(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref int pData);
}

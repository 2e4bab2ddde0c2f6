/*
 * Handler for DispId 14; pData is a by-reference short passed beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsWriteIntegerIndEventHandler(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, ref short pData);
}

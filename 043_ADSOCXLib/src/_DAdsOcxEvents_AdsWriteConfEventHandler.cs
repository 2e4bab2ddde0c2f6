/*
 * Handler for DispId 1, receiving only the invoke id and result code.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsWriteConfEventHandler(int nInvokeId, int nResult);
}

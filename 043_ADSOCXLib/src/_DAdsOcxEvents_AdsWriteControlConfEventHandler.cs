/*
 * Handler for DispId 2, receiving only the invoke id and result code.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsWriteControlConfEventHandler(int nInvokeId, int nResult);
}

/*
 * Handler signature for DispId 27: index group, index offset and error code.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsConnectErrorEventHandler(int indexGroup, int indexOffset, int errorCode);
}

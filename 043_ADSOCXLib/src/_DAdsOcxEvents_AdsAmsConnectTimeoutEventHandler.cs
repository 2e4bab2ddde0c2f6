/*
 * Handler signature for DispId 26, taking only index group and offset.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsAmsConnectTimeoutEventHandler(int indexGroup, int indexOffset);
}

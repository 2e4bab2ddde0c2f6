/*
 * Handler signature for DispId 29, taking index group and offset.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadConnectUpdateEventHandler(int nIndexGroup, int nIndexOffset);
}

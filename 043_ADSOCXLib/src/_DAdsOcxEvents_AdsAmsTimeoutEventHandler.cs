/*
 * Handler signature for DispId 25, whose only argument is nInvokeId.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsAmsTimeoutEventHandler(int nInvokeId);
}

/*
 * Parameterless handler for DispId 34; it receives no event data.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsServerSymChangedEventHandler();
}

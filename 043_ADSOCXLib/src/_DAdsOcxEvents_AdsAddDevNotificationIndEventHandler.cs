/*
 * Handler delegate matching DispId 8's six int parameters, excluded from COM visibility.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsAddDevNotificationIndEventHandler(int nInvokeId, int nTransMode, int nCycleTime, int nChangeFilter, int nIndexGroup, int nIndexOffset);
}

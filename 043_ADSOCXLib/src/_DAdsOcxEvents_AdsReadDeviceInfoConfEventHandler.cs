/*
 * Handler for DispId 7; pName is marshalled as a BSTR string.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadDeviceInfoConfEventHandler(int nInvokeId, int nResult, [MarshalAs(UnmanagedType.BStr)] string pName, int nVersion);
}

/*
 * Handler for DispId 24; pData arrives as a BSTR string rather than by reference.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadStringConfEventHandler(int nInvokeId, int nResult, int cbLength, [MarshalAs(UnmanagedType.BStr)] string pData);
}

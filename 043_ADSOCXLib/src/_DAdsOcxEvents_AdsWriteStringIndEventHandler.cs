/*
 * Handler for DispId 16; pData arrives by value as a BSTR string, beside cbLength.
 */
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsWriteStringIndEventHandler(int nInvokeId, int nIndexGroup, int nIndexOffset, int cbLength, [MarshalAs(UnmanagedType.BStr)] string pData);
}

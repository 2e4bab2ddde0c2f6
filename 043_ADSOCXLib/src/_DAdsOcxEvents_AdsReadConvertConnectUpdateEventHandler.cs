/*
 * Handler for DispId 38, with the same by-reference VARIANT parameters as the DispId 37 handler.
 */
using System;
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadConvertConnectUpdateEventHandler(DateTime dateTime, int nMs, int hConnect, [MarshalAs(UnmanagedType.Struct)] ref object data, [Optional, MarshalAs(UnmanagedType.Struct)] ref object hUser);
}

/*
 * Handler for DispId 36; data and hUser arrive by value as VARIANTs, with hUser optional.
 */
using System;
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadConnectUpdateExEventHandler(DateTime dateTime, int nMs, int hConnect, [MarshalAs(UnmanagedType.Struct)] object data, [MarshalAs(UnmanagedType.Struct), Optional] object hUser);
}

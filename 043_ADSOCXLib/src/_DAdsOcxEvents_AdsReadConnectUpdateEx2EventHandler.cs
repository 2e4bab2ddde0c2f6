/*
 * Handler for the hidden DispId 37; data and hUser are by-reference VARIANTs, and hUser is
 * optional.
 */
using System;
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsReadConnectUpdateEx2EventHandler(DateTime dateTime, int nMs, int hConnect, [MarshalAs(UnmanagedType.Struct)] ref object data, [MarshalAs(UnmanagedType.Struct), Optional] ref object hUser);
}

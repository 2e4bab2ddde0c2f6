/*
 * Handler for DispId 35; dateTime comes from an Automation DATE and both strings are marshalled as
 * BSTRs.
 */
using System;
using System.Runtime.InteropServices;

namespace ADSOCXLib
{
	[ComVisible(false)]
	public delegate void _DAdsOcxEvents_AdsLogNotificationEventHandler(DateTime dateTime, int nMs, int dwMsgCtrl, int nServerPort, [MarshalAs(UnmanagedType.BStr)] string szDeviceName, [MarshalAs(UnmanagedType.BStr)] string szLogMsg);
}

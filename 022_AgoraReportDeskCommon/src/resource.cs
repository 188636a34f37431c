/*
 * Declares icon size values, a locked-flag bit, and SHFILEINFO laid out for the Win32
 * SHGetFileInfo call, with fixed 260- and 80-character inline text buffers.
 */
using System;
using System.Drawing.Text;
using System.Runtime.InteropServices;

namespace Agora.ReportDesk.Common
{
	public enum IconSize : uint {Large = 0, Small = 1}
	public enum LockedFlags:int
	{
		SupportsBrowserTitle=0x00000001
	}

	internal struct SHFILEINFO
	{
		public IntPtr hIcon;
		public IntPtr iIcon;
		public uint dwAttributes;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
		public string szDisplayName;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 80)]
		public string szTypeName;
	}
}

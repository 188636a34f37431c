/*
 * Asks the Windows shell, through SHGetFileInfo, for the icon of a file name made from "file" and
 * the given extension, then copies that icon into a managed Icon and releases the shell's handle
 * before returning it.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace Agora.ReportDesk.Common
{
	/// <summary>
	/// Gets the icon that the shell shows for a file extension.
	/// </summary>
	public sealed class IconHandler
	{
		private const uint SHGFI_ICON = 0x100;
		private const uint SHGFI_USEFILEATTRIBUTES = 0x10;
		private const uint FILE_ATTRIBUTE_NORMAL = 0x80;

		[DllImport("shell32.dll", CharSet = CharSet.Auto)]
		private static extern IntPtr SHGetFileInfo(string pszPath, uint dwFileAttributes, ref SHFILEINFO psfi, uint cbFileInfo, uint uFlags);

		[DllImport("user32.dll")]
		private static extern bool DestroyIcon(IntPtr hIcon);

		private IconHandler()
		{
		}

		public static Icon IconFromExtensionShell(string extension, IconSize size)
		{
			// An extension given as "txt" becomes ".txt", so the name queried is "file.txt".
			if (!extension.StartsWith(".")) extension = "." + extension;
			SHFILEINFO info = new SHFILEINFO();
			// With SHGFI_USEFILEATTRIBUTES the shell looks only at the name and the attributes
			// passed, so no such file has to exist; the IconSize value is OR'd into the flags as
			// it stands.
			SHGetFileInfo("file" + extension, FILE_ATTRIBUTE_NORMAL, ref info, (uint)Marshal.SizeOf(info), SHGFI_ICON | SHGFI_USEFILEATTRIBUTES | (uint)size);
			if (info.hIcon == IntPtr.Zero)
				throw new Exception("No Icon For Extension '" + extension + "'");
			// The clone is taken before DestroyIcon frees the handle, so the icon returned keeps
			// working after the handle is gone.
			Icon icon = (Icon)Icon.FromHandle(info.hIcon).Clone();
			DestroyIcon(info.hIcon);
			return icon;
		}
	}
}

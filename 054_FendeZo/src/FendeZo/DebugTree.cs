/*
 * Holds static exception-logging entry points; the private constructor blocks instances, and the
 * two-argument overload forwards with empty object type, Guid and system type strings.
 */
using System;
using System.Runtime.InteropServices;

namespace FendeZo
{
	[ComVisible(false)]
	internal sealed class DebugTree
	{
		private DebugTree()
		{
		}

		public static void WriteDBException(string message, string objectType, string guid, string systemType, Exception exc)
		{
		}

		public static void WriteDBException(string message, Exception exc)
		{
			WriteDBException(message,string.Empty,string.Empty,string.Empty,exc);
		}

	}
}

/*
 * Makes sure a registry key path exists under the given hive by opening it writable or creating
 * it. Permission failures are silently swallowed, and any other failure is rethrown as
 * InvalidRegistryAccessException.
 */
using System;
using Microsoft.Win32;
using System.Windows.Forms;
using System.Security;
using AlnoLix.Tools.Configuration;

namespace AlnoLix.Tools
{
	public static class RegistryHelper
	{
		/// <summary>
		/// Opens/creates a key
		/// </summary>
		public static void AssureKey(RegistryKey hive, String keyPath) {
			try {
				RegistryKey key = hive.OpenSubKey(keyPath, true);
				if (key == null) key = hive.CreateSubKey(keyPath);

				key.Close();
			} catch (SecurityException) {
			} catch (UnauthorizedAccessException) {
			} catch (Exception ex) {
				throw new InvalidRegistryAccessException(ex);
			}
		}
	}
}

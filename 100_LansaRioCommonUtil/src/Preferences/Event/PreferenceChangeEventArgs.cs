/*
 * Holds a changed preference's key and its new value, both fixed at construction, as event data.
 */
using System;

namespace LansaRio.Common.Util.Preferences.Event
{
	public class PreferenceChangeEventArgs : EventArgs
	{
		private readonly string key;
		private readonly object newVal;

		public PreferenceChangeEventArgs(string key, object newVal)
		{
			this.key    = key;
			this.newVal = newVal;
		}

		public string Key
		{
			get { return key; }
		}

		public object NewValue
		{
			get { return newVal; }
		}
	}
}

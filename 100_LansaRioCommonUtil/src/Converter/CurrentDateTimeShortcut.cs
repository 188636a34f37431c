/*
 * Recognizes the exact text "+" as a shortcut and evaluates it to the current local date and time.
 * The constructor is private, so GetInstance hands out the one shared instance.
 */
using System;

namespace LansaRio.Common.Util.Converter
{
	/// <summary>
	/// A shortcut for today's date.
	/// </summary>
	public class CurrentDateTimeShortcut : IShortcut
	{
		private static readonly string SHORTCUT_TEXT = "+";
		private static readonly CurrentDateTimeShortcut s_instance = new CurrentDateTimeShortcut();

		// --------------------------------------------------------------------
		private CurrentDateTimeShortcut() {}

		// --------------------------------------------------------------------
		public bool IsShortcut( string text )
		{
			// This is an exact, case-sensitive match, so " +", "" and null are not shortcuts, and
			// null gives false rather than throwing.
			return SHORTCUT_TEXT.Equals( text );
		}
		
		// --------------------------------------------------------------------
		public object Evaluate( string text )
		{
			if (IsShortcut( text ))
				return DateTime.Now;

			// Any text that IsShortcut rejects ends here, so testing with IsShortcut first avoids
			// the exception.
			throw new ArgumentException("'" + text + "' is not a shortcut for today's date");
		}

		// --------------------------------------------------------------------
		public static CurrentDateTimeShortcut GetInstance()
		{
			return s_instance;
		}
	}
}

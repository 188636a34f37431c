/*
 * Turns the exact text "+" into today's date with a zero time part, through one shared instance
 * from GetInstance; Evaluate throws ArgumentException for any other text, so callers check
 * IsShortcut first.
 */
using System;

namespace LansaRio.Common.Util.Converter
{
	/// <summary>
	/// An <code>IShortcut</code> implementation which evaluates to the current day
	/// date (not time).
	/// </summary>
	public class CurrentDateShortcut: IShortcut
	{
		private CurrentDateShortcut()
		{}

		public bool IsShortcut(string text)
		{
			// Called on the constant, so a null text gives false rather than an exception.
			return SHORTCUT_TEXT.Equals(text);
		}

		public object Evaluate(string text)
		{
			if(IsShortcut(text))
				return DateTime.Today;
			else
				throw new ArgumentException(
					"'"+text+"' is not a shortcut for today's date");
		}

		/**********************************************************************/

		public static CurrentDateShortcut GetInstance()
		{
			return s_instance;
		}

		/**********************************************************************/

		#region Member variables
		private static readonly string SHORTCUT_TEXT = "+";

		private static readonly CurrentDateShortcut s_instance = new CurrentDateShortcut();
		#endregion
	}
}

using System;
using System.Resources;

namespace LansaRio.Common.Util.Error
{
	/// <summary> Exception to indicate that a method has been passed an illegal or inappropriate argument.
	/// The arguments are invalid.</summary>
	public class InvalidCommandLineArgumentsException : SSException
	{
		internal static readonly string __SSRES__USER = "Invalid arguments, please input -help to see help file.";
		/// <summary>
		/// The detail text differs from the user text only by one trailing period.
		/// </summary>
		internal static readonly string __SSRES__DETAIL = "Invalid arguments, please input -help to see help file..";
		
		public InvalidCommandLineArgumentsException():base()
		{
		}
	}
}

using System;

namespace LansaRio.Common.Util.CommandLine
{
	/// <summary>
	/// Summary description for Switch.
	/// </summary>
	public class Switch : CommandLineArgument
	{
		private string _key;

		public Switch(string key)
		{
			_key = key;
		}

		/// <summary>
		/// The key on which the value is accessed.
		/// </summary>
		public string Key
		{
			get
			{
				return _key;
			}
			set
			{
				_key = value;
			}
		}

		public override string LookupCode
		{
			get
			{
				return _key;
			}
			set
			{
				throw new Exception("Can't assign lookup code for switch.");
			}
		}
	}
}

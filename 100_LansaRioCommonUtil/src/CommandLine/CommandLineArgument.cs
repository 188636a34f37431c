using System;

namespace LansaRio.Common.Util.CommandLine
{
	/// <summary>
	/// One argument a command line may hold: a switch or a positional argument. Process marks
	/// the ones it finds as present.
	/// </summary>
	public abstract class CommandLineArgument
	{
		private bool _isPresent;
		private string _description;

		public bool IsPresent
		{
			get { return _isPresent; }
			set { _isPresent = value; }
		}

		public string Description
		{
			get { return _description; }
			set { _description = value; }
		}

		/// <summary>
		/// The name the argument is known by (a switch's key).
		/// </summary>
		public abstract string LookupCode { get; set; }
	}

	/// <summary>
	/// A switch that takes the next argument as its value, e.g. "-u admin".
	/// </summary>
	public class ValueSwitch : Switch
	{
		private string _value;

		public ValueSwitch(string key) : base(key)
		{
		}

		public string Value
		{
			get { return _value; }
			set { _value = value; }
		}
	}

	/// <summary>
	/// An argument given by its position among the arguments that are no switches.
	/// </summary>
	public class PositionalArgument : CommandLineArgument
	{
		private string _lookupCode;
		private string _value;
		private bool _isMandatory;

		public PositionalArgument()
		{
		}

		public PositionalArgument(bool isMandatory)
		{
			_isMandatory = isMandatory;
		}

		public override string LookupCode
		{
			get { return _lookupCode; }
			set { _lookupCode = value; }
		}

		public string Value
		{
			get { return _value; }
			set { _value = value; }
		}

		public bool IsMandatory
		{
			get { return _isMandatory; }
			set { _isMandatory = value; }
		}
	}
}

/*
 * Implements CLEAN, which returns the argument's text form with control codes 0 to 31 and a few
 * codes in the U+0080 to U+009F range removed. Construction throws on a wrong argument count and
 * reports a collection argument through providers.AddException. ToStringValue gets the text and
 * passes it to the private Clean filter.
 */
using System;
using System.Text;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.Text
{
	internal class FunctionClean : FunctionBase
	{
		private const string _functionName = "CLEAN";
	
		public FunctionClean(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);

			if (Parameters.Count !=1) 
			{ 
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter." ); 
			}

			if (Parameters[0].IsCollection == true)
			{
				providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));
			}
		}

		public override string Display()
		{
			return DisplayFunction(_functionName);
		}

		public override Object ToValue()
		{
			return ToStringValue();
		}

		public override String ToStringValue()
		{
			// An empty reference gives "" without evaluating the argument. The cast assumes every
			// reference parameter is a CalculationIdentity.
			if (Parameters[0].IsReference == true && ((Calculations.CalculationIdentity)Parameters[0]).Reference.IsEmpty == true)
			{
				return "";
			}

			Object result = Parameters[0].ToValue();
			// ReturnType is read after ToValue because evaluation can settle an Unknown type. If
			// it is still Unknown, the value is rejected.
			if (Parameters[0].ReturnType == Identities.Unknown)
			{
				throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
			}

			string value = result.ToString(); 

			return Clean( value );
		}

		public override Identities ReturnType
		{
			get
			{
				return Identities.String;
			}
		}

		public override Int32 ParameterDescriptionCount
		{
			get
			{
				return 1;
			}
		}

		public override String GetParameterDescriptionAt(Int32 index)
		{
			return "CLEAN(value)";
		}

		/// <summary>
		/// Rebuilds the string from the UTF-16 bytes of the characters that pass the filter. For
		/// example, "a\tb" loses the tab (bytes 9, 0) and becomes "ab".
		/// </summary>
		private String Clean( string value)
		{
			// Each UTF-16 character becomes two bytes, low byte first, so the loop steps by 2.
			byte[] bytes = Encoding.Unicode.GetBytes(value);
			List<byte> cleanBytes = new List<byte>(value.Length);

			for (Int32 i = 0 ; i < bytes.Length ; i += 2 )
			{
				// A character above U+00FF is always kept whole; the control codes are tested only
				// where the high byte is 0.
				if (bytes[i + 1] != 0 || bytes[i] > 31
					&& bytes[i] != 129
					&& bytes[i] != 141
					&& bytes[i] != 143
					&& bytes[i] != 144
					&& bytes[i] != 157)
				{
					cleanBytes.Add( bytes[i] );
					cleanBytes.Add( bytes[i + 1] );
				}
			}

			return Encoding.Unicode.GetString( cleanBytes.ToArray() );
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns the text representation of a value with all nonprintable characters removed.";
		}
	}
}

/*
 * Implements VALUE, which turns a string argument into a typed value by passing it to
 * ResolveString on the provider list kept from construction. The type found there becomes this
 * function's ReturnType. ReturnType is therefore Unknown until ToValue first succeeds and
 * afterwards reflects the latest successful evaluation. Construction throws unless there is
 * exactly one argument, and it reports a collection or non-string argument through
 * providers.AddException.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
	internal class FunctionValue : FunctionBase
	{
		private const string _functionName = "VALUE";
		/// <summary>
		/// The provider list is kept so ToValue can resolve the argument text after construction.
		/// </summary>
		private ReferenceProviderList _providers;
		private Identities _resultType = Identities.Unknown;

		public FunctionValue(string parameters, ReferenceProviderList providers)
		{
			ResolveParameters(parameters, providers);

			_providers = providers;

			if (Parameters.Count != 1) 
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter." ); 
			}

			if (Parameters[0].IsCollection == true)
			{
				providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));
			}

			if (Parameters[0].ReturnType != Identities.String && Parameters[0].ReturnType != Identities.Unknown)
			{
				providers.AddException( new InvalidFunctionParameterException( _functionName, "Only the following data types are supported: string" ));
			}
		}

		public override string Display()
		{
			return DisplayFunction(_functionName);
		}

		public override Object ToValue()
		{
			Object result = null;

			// An Unknown argument is evaluated first and must come out as String. Its value is
			// kept in result so the argument is not evaluated twice.
			if (Parameters[0].ReturnType == Identities.Unknown)
			{
				result = Parameters[0].ToValue();
				if (Parameters[0].ReturnType != Identities.String)
				{
					throw new InvalidFunctionParameterException(_functionName, "The value is invalid (Parameter 1)");
				}
			}

			if (Parameters[0].ReturnType == Identities.String)
			{
				Identities resultIdentity = Identities.String;
				bool providerFound = false;

				// A null result means the argument already had String type, so it is read through
				// ToStringValue.
				if (result == null)
				{
					result = _providers.ResolveString(Parameters[0].ToStringValue(), ref resultIdentity, ref providerFound);
				}
				else
				{
					result = _providers.ResolveString(result.ToString(), ref resultIdentity, ref providerFound);
				}

				// A false providerFound after ResolveString is treated as an invalid value.
				if (providerFound == false)
				{
					throw new InvalidFunctionParameterException(_functionName, "The value is invalid (Parameter 1)");
				}

				_resultType = resultIdentity;

				// Each unboxing cast needs the boxed type to match the reported identity exactly;
				// otherwise InvalidCastException is thrown. Any identity other than the four
				// handled here resets the type to Unknown and fails.
				switch (resultIdentity)
				{
					case Identities.String:
						return result.ToString();
					case Identities.Date:
						return (DateTime)result;
					case Identities.Boolean:
						return (Boolean)result;
					case Identities.Number:
						return (Decimal)result;
					default:
						_resultType = Identities.Unknown;
						throw new InvalidFunctionParameterException(_functionName, "Provider error");
				}
			}

			// This is reached only when the argument's type was neither String nor Unknown.
			throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 1)");
		}

		public override Identities ReturnType
		{
			get
			{
				return _resultType;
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
			return "VALUE(stringValue)";
		}

		public override String GetFunctionDescriptionAt(Int32 index)
		{
			return "Returns stringValue converted to a number or date.";
		}

	}
}

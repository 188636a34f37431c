/*
 * Implements SERIAL, which converts in both directions between a date and its spreadsheet serial
 * number using the ExcelFunctions helpers. The 1904 flag captured at construction is passed to
 * every conversion. Because the result type depends on the argument, ReturnType reports Unknown
 * until ToValue has run. After that it reports Date for a numeric argument and Number for a date
 * argument. Arguments that are neither numbers nor dates are recorded as errors at construction,
 * if their type is known then, and throw at evaluation.
 */
using System;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;


namespace Agora.Athena.Functions
{
	public class AthenaFunctionSerial : FunctionBase
	{
		private const string _functionName = "SERIAL";
		/// <summary>
		/// Chooses the date system used by both conversion directions.
		/// </summary>
		private bool _is1904;
		private Identities _returnType = Identities.Unknown;

		public AthenaFunctionSerial(string parameters, ReferenceProviderList providers, bool is1904)
		{
			this._is1904 = is1904;

			this.ResolveParameters(parameters, providers);
			if(this.Parameters.Count != 1)
			{
				throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter.");
			}
			for(int i = 0; i < this.Parameters.Count; i++)
			{
				if(this.Parameters[i].IsCollection)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i+1) + ")"));
				}
				// Unknown is allowed here because some parameters only reveal their type when
				// evaluated. ToValue checks the type again.
				if(this.Parameters[i].ReturnType != Identities.Number && this.Parameters[i].ReturnType != Identities.Date && this.Parameters[i].ReturnType != Identities.Unknown)
				{
					providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number, date (Parameter " + (i+1) + ")"));
				}
			}

		}

		public override string Display()
		{
			return base.DisplayFunction(_functionName);
		}

        public override object ToValue()
        {
            // The argument's type picks the direction of conversion, and _returnType is set to the
            // opposite type before the result is returned.
            switch (this.Parameters[0].ReturnType)
            {
                case Identities.Number:
                    this._returnType = Identities.Date;
                    // The decimal from ToNumberValue is narrowed to double, the type the
                    // conversion helper accepts.
                    return ExcelFunctions.GetDoubleAsDate((double)this.Parameters[0].ToNumberValue(), this._is1904);
                case Identities.Date:
                    this._returnType = Identities.Number;
                    // The serial comes back as a double and is returned as decimal, the numeric
                    // type ToNumberValue uses.
                    return (decimal) ExcelFunctions.GetDateAsDouble(this.Parameters[0].ToDateTimeValue(), this._is1904);
                case Identities.Unknown:
                    // The argument is evaluated once to learn its type, and the boxed result is
                    // then converted without evaluating it again.
                    object o = this.Parameters[0].ToValue();
                    switch (this.Parameters[0].ReturnType)
                    {
                        case Identities.Number:
                            this._returnType = Identities.Date;
                            // A boxed number must be unboxed as decimal before it can become a
                            // double. Unboxing straight to double would throw.
                            return ExcelFunctions.GetDoubleAsDate((double)(decimal)o, this._is1904);
                        case Identities.Date:
                            this._returnType = Identities.Number;
                            return (decimal)ExcelFunctions.GetDateAsDouble((DateTime)o, this._is1904);
                        default:
                            throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number, date (Parameter 1)");
                    }

                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number, date (Parameter 1)");
            }
        }

        public override Identities ReturnType
        {
            get { return _returnType; }
        }

		public override int ParameterDescriptionCount
		{
			get{return 1;}
		}

		public override string GetParameterDescriptionAt(int index)
		{
			return "SERIAL(dateOrNumberValue)";
		}

		public override string GetFunctionDescriptionAt(int index)
		{
			return "Returns the serial number of a date, or the date of a serial number."; 
		}
	}
}

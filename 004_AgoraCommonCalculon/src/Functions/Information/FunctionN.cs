
/*
 * Evaluates N, which converts its single argument to a number. Numbers pass through unchanged.
 * Strings, unsupported types, empty ranges and evaluations that throw give 0. Booleans and dates
 * are handed to the provider list for conversion. For a range only the first element is
 * considered. Unlike the error functions, the constructor lets resolution failures propagate, and
 * it keeps the providers so ToNumberValue can call ResolveBool and ResolveDate.
 */
namespace Agora.Common.Calculon.Functions.Information
{
    internal class FunctionN : FunctionBase
    {

        private const string _functionName = "N";
        /// <summary>
        /// Needed at evaluation time for the ResolveBool and ResolveDate conversions.
        /// </summary>
        private ReferenceProviderList _providers;

        public FunctionN(string parameters, ReferenceProviderList providers)
        {
            _providers = providers;
            ResolveParameters(parameters, providers);

            // make sure parameters count is correct
            if (Parameters.Count != 1)
            {
                throw new InvalidFunctionParameterException("N", "Requires 1 parameter");
            }
        }

        public override string Display()
        {
            return DisplayFunction("N");
        }

        public override object ToValue()
        {
            return ToNumberValue();
        }

        public override decimal ToNumberValue()
        {
            // Holds the result of evaluating an argument of unknown type, so the boolean and date
            // cases reuse it instead of evaluating again.
            object value = null;
            // Both values are passed by reference to the provider conversions, which may update
            // them; a converted value is used only when returnResolved comes back true.
            var foundDependency = Identities.String;
            var returnResolved = false;
            if (Parameters[0].IsCollection)
            {
                var enumerator = Parameters[0].GetEnumerator();
                // An empty range gives 0 before any enumeration.
                if (Parameters[0].GetEnumeratorSize == 0)
                {
                    // empty range
                    return 0.0m;
                }
                // Every branch of the switch returns, so only the first element decides and the
                // loop body never runs a second time.
                while (enumerator.MoveNext())
                {
                    // An element of unknown type is evaluated first; any exception gives 0, so N
                    // reports no error from such an element.
                    if (enumerator.Current.ReturnType == Identities.Unknown)
                    {
                        try
                        {
                            value = enumerator.Current.ToValue();
                        }
                        catch
                        {
                            // something wrong happened..
                            return 0.0m;
                        }
                    }
                    // ReturnType is read after the evaluation above, so the case follows the
                    // element's type at that point.
                    switch (enumerator.Current.ReturnType)
                    {
                        case Identities.Number:
                            return enumerator.Current.ToNumberValue();
                        case Identities.String:
                            return 0.0m;
                        case Identities.Boolean:
                            if (value == null)
                            {
                                value = enumerator.Current.ToBooleanValue();
                            }
                            // The boolean is converted by the providers, and the result counts
                            // only if returnResolved is set and the result is a decimal; otherwise
                            // the result is 0. For example, if the providers resolve true to 1m
                            // and set the flag, N returns 1.
                            value = _providers.ResolveBool((bool)value,
                                                          ref foundDependency,
                                                          ref returnResolved);
                            if (returnResolved && value is decimal)
                            {
                                return (decimal)value;
                            }
                            return 0.0m;
                        case Identities.Date:
                            if (value == null)
                            {
                                value = enumerator.Current.ToDateTimeValue();
                            }
                            // Dates follow the same rule as booleans: a resolved decimal is
                            // returned, and anything else gives 0.
                            value = _providers.ResolveDate((System.DateTime)value,
                                                          ref foundDependency,
                                                          ref returnResolved);
                            if (returnResolved && value is decimal)
                            {
                                return (decimal)value;
                            }
                            return 0.0m;
                        default:
                            return 0.0m;
                    }
                }
                // Reached only if the enumerator yields no element although the reported size is
                // not zero.
                return 0.0m;
            }
            else
            {
                // not a collection
                if (Parameters[0].ReturnType == Identities.Unknown)
                {
                    // A single argument of unknown type is evaluated once; a failure gives 0, and
                    // the value is kept for the boolean and date cases.
                    try
                    {
                        value = Parameters[0].ToValue();
                    }
                    catch
                    {
                        // something wrong happened..
                        return 0.0m;
                    }
                }
                // Same mapping as for a range element: numbers pass through, strings and other
                // types give 0, and booleans and dates depend on the provider conversion.
                switch (Parameters[0].ReturnType)
                {
                    case Identities.Number:
                        return Parameters[0].ToNumberValue();
                    case Identities.String:
                        return 0.0m;
                    case Identities.Boolean:
                        if (value == null)
                        {
                            value = Parameters[0].ToBooleanValue();
                        }
                        value = _providers.ResolveBool((bool)value,
                                                      ref foundDependency,
                                                      ref returnResolved);
                        if (returnResolved && value is decimal)
                        {
                            return (decimal)value;
                        }
                        return 0.0m;
                    case Identities.Date:
                        if (value == null)
                        {
                            value = Parameters[0].ToDateTimeValue();
                        }
                        value = _providers.ResolveDate((System.DateTime)value,
                                                      ref foundDependency,
                                                      ref returnResolved);
                        if (returnResolved && value is decimal)
                        {
                            return (decimal)value;
                        }
                        return 0.0m;
                    default:
                        return 0.0m;
                }
            }
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "N(value)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns a value converted to a number.";
        }
    }
}

/*
 * Evaluates ISERROR, which returns true when its single argument carries any kind of error, not
 * applicable included, and false otherwise. Any failure while the constructor resolves the
 * argument, whether thrown or recorded on the providers, sets one flag; ToBooleanValue returns
 * true for it before reading Parameters. Otherwise the argument is evaluated or its reference's
 * ErrorType is checked.
 */
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    internal class FunctionIsError : FunctionBase
    {

        private const string _functionName = "ISERROR";
        /// <summary>
        /// True when construction met an error; the parameter count check is then skipped and
        /// Parameters is never read.
        /// </summary>
        private bool _IsErrorDuringCtor = false;

        public FunctionIsError(string parameters, ReferenceProviderList providers)
        {
            var exceptionCount = providers.ExceptionCount;
            try
            {
                ResolveParameters(parameters, providers);
            }
            catch
            {
                _IsErrorDuringCtor = true;
                return;
            }

            // Exceptions recorded during resolution are removed from the providers, since ISERROR
            // reports them through its true result.
            if (providers.ExceptionCount != exceptionCount)
            {
                // remove any reference exception
                providers.RemoveException(providers.ExceptionCount - exceptionCount);
                _IsErrorDuringCtor = true;
                return;
            }

            // make sure parameters count is correct
            if (Parameters.Count != 1)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return ToBooleanValue();
        }

        public override bool ToBooleanValue()
        {
            if (_IsErrorDuringCtor)
            {
                // this ctor checking that we don't have errors..
                return true;
            }
            if (Parameters[0].IsCollection)
            {
                var enumerator = Parameters[0].GetEnumerator();
                while (enumerator.MoveNext())
                {
                    // Any exception from evaluating an element of unknown type gives true. The
                    // first element with an error ends the scan, and a collection without one
                    // gives false.
                    if (enumerator.Current.ReturnType == Identities.Unknown)
                    {
                        try
                        {
                            enumerator.Current.ToValue();
                        }
                        catch
                        {
                            return true;
                        }
                    }
                    if (enumerator.Current is CalculationReference &&
                        (enumerator.Current as CalculationReference).ErrorType != ErrorType.None)
                    {
                        return true;
                    }
                }
            }
            else
            {
                if (Parameters[0].ReturnType == Identities.Unknown)
                {
                    try
                    {
                        Parameters[0].ToValue();
                    }
                    catch
                    {
                        return true;
                    }
                }
                // For a single reference, its ErrorType answers directly, so a reference with
                // ErrorType None returns false without being evaluated again.
                if (Parameters[0].IsReference)
                {
                    var identity = (CalculationIdentity)Parameters[0];
                    return identity.Reference.ErrorType != ErrorType.None;
                }
                // Other arguments are evaluated here; one of unknown type ends up evaluated twice
                // in all. Any exception gives true.
                try
                {
                    Parameters[0].ToValue();
                }
                catch
                {
                    return true;
                }
            }
            return false;
        }

        public override Identities ReturnType
        {
            get { return Identities.Boolean; }
        }

        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "ISERROR(value)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if the value has an error.";
        }

    }
}

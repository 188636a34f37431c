/*
 * Evaluates ISERR, which returns true when its single argument carries any error except not
 * applicable, and false for a not-applicable error or for no error. The constructor turns failures
 * met while resolving the argument into two flags, and ToBooleanValue checks these before it reads
 * Parameters. Otherwise the argument is evaluated, or a reference's ErrorType is read, in the same
 * order as in ERROR.TYPE, ISERROR and ISNA; only the final mapping to a result differs.
 */
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    internal class FunctionIsErr : FunctionBase
    {

        private const string _functionName = "ISERR";
        /// <summary>
        /// Set when resolving the argument threw or recorded new provider exceptions;
        /// ToBooleanValue then answers from the flags alone.
        /// </summary>
        private bool _IsErrorDuringCtor = false;
        /// <summary>
        /// Marks a construction failure as a not-applicable one, which ISERR reports as false.
        /// </summary>
        private bool _IsErrorDuringCtorNA = false;

        public FunctionIsErr(string parameters, ReferenceProviderList providers)
        {
            var exceptionCount = providers.ExceptionCount;
            try
            {
                ResolveParameters(parameters, providers);
            }
            catch (FunctionHasNotApplicableException)
            {
                _IsErrorDuringCtorNA = true;
                _IsErrorDuringCtor = true;
                return;
            }
            catch (System.Exception)
            {
                _IsErrorDuringCtor = true;
                return;
            }

            // New exceptions recorded during resolution are removed from the providers and treated
            // as an error other than not applicable, so ISERR of such an argument is true.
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
            // A construction failure flagged as not applicable gives false; any other construction
            // failure gives true.
            if (_IsErrorDuringCtor)
            {
                // this ctor checking that we don't have errors other than
                // a NA error...
                return _IsErrorDuringCtorNA ? false : true;
            }
            if (Parameters[0].IsCollection)
            {
                var enumerator = Parameters[0].GetEnumerator();
                while (enumerator.MoveNext())
                {
                    // An element of unknown type is evaluated to surface its error; a
                    // not-applicable exception gives false and every other exception gives true,
                    // and either one ends the scan.
                    if (enumerator.Current.ReturnType == Identities.Unknown)
                    {
                        try
                        {
                            enumerator.Current.ToValue();
                        }
                        catch (FunctionHasNotApplicableException)
                        {
                            return false;
                        }
                        catch
                        {
                            return true;
                        }
                    }
                    // The first reference element with an error decides the result; elements with
                    // no error are skipped, and if none decides, the method falls through to
                    // return false.
                    if (enumerator.Current is CalculationReference &&
                        (enumerator.Current as CalculationReference).ErrorType != ErrorType.None)
                    {
                        return (enumerator.Current as CalculationReference).ErrorType != ErrorType.NotApplicable;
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
                    catch (FunctionHasNotApplicableException)
                    {
                        return false;
                    }
                    catch
                    {
                        return true;
                    }
                }
                if (Parameters[0].IsReference)
                {
                    var identity = (CalculationIdentity)Parameters[0];
                    if (identity.Reference.ErrorType != ErrorType.None)
                    {
                        return identity.Reference.ErrorType != ErrorType.NotApplicable;
                    }
                }
                // Reached for a reference with no error or for any other argument; a value of
                // unknown type is evaluated a second time here. If evaluation completes without an
                // exception, the final false is returned.
                try
                {
                    Parameters[0].ToValue();
                }
                catch (FunctionHasNotApplicableException)
                {
                    return false;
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
            return "ISERR(value)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if the value has an error except #N/A.";
        }

    }
}

/*
 * Evaluates ISNA, which returns true only when its single argument carries a not-applicable error,
 * such as the exception NA() throws, and false for any other error or none. It follows the same
 * steps as ISERR: first the constructor flags, then evaluation or the reference's ErrorType. The
 * treatment of not-applicable errors and other errors is swapped.
 */
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    internal class FunctionIsNA : FunctionBase
    {

        private const string _functionName = "ISNA";
        /// <summary>
        /// Set when resolving the argument threw or recorded new provider exceptions.
        /// </summary>
        private bool _IsErrorDuringCtor = false;
        /// <summary>
        /// Set only for a not-applicable failure in the constructor; it is the only construction
        /// failure ISNA reports as true.
        /// </summary>
        private bool _IsErrorDuringCtorNA = false;

        public FunctionIsNA(string parameters, ReferenceProviderList providers)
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

            // Exceptions recorded during resolution are removed and counted as an error other than
            // not applicable, so the result is false.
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
                // this ctor checking that we don't have errors or that
                // it's not a NA error
                return _IsErrorDuringCtorNA ? true : false;
            }
            if (Parameters[0].IsCollection)
            {
                var enumerator = Parameters[0].GetEnumerator();
                while (enumerator.MoveNext())
                {
                    // When an element of unknown type is evaluated, a not-applicable exception
                    // gives true and any other exception gives false; either one ends the scan.
                    if (enumerator.Current.ReturnType == Identities.Unknown)
                    {
                        try
                        {
                            enumerator.Current.ToValue();
                        }
                        catch (FunctionHasNotApplicableException)
                        {
                            return true;
                        }
                        catch
                        {
                            return false;
                        }
                    }
                    // The first reference element with an error decides, by whether that error is
                    // NotApplicable; if no element decides, the result is false.
                    if (enumerator.Current is CalculationReference &&
                        (enumerator.Current as CalculationReference).ErrorType != ErrorType.None)
                    {
                        return (enumerator.Current as CalculationReference).ErrorType == ErrorType.NotApplicable;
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
                        return true;
                    }
                    catch
                    {
                        return false;
                    }
                }
                // A reference with ErrorType None falls through to the evaluation below rather
                // than returning.
                if (Parameters[0].IsReference)
                {
                    var identity = (CalculationIdentity)Parameters[0];
                    if (identity.Reference.ErrorType != ErrorType.None)
                    {
                        return identity.Reference.ErrorType == ErrorType.NotApplicable;
                    }
                }
                // Evaluates the argument again; for example, an argument that throws
                // FunctionHasNotApplicableException here gives true, while one that evaluates
                // without an exception gives the final false.
                try
                {
                    Parameters[0].ToValue();
                }
                catch (FunctionHasNotApplicableException)
                {
                    return true;
                }
                catch
                {
                    return false;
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
            return "ISNA(value)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if the value has an #N/A error.";
        }

    }
}

/*
 * Evaluates the ERROR.TYPE function, mapping the error carried by its single argument to a numeric
 * code: 1 for a null result, 2 for division by zero, 3 for a value error or any other failure, 4
 * for a reference error, 5 for a name, overflow or unknown-reference error, 6 for a number error
 * and 7 for not applicable. The constructor resolves the argument and turns any failure there into
 * a stored code, so ToNumberValue can answer without reading an argument that may not have
 * resolved. Otherwise ToNumberValue evaluates the argument, maps the exception it throws or its
 * reference's ErrorType to a code, and throws a not-applicable exception when it finds no error.
 */
using System;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    internal class FunctionErrorType : FunctionBase
    {
        private const string _functionName = "ERROR.TYPE";
        /// <summary>
        /// Kept so ToNumberValue can check, after evaluating the argument, whether the provider
        /// list holds any recorded exception.
        /// </summary>
        private ReferenceProviderList _providers;
        /// <summary>
        /// Error code fixed during construction; 0.0 means construction succeeded and ToNumberValue
        /// must evaluate the argument, while 7 or 3 is returned as it is.
        /// </summary>
        private decimal _ctorResult = 0.0m;

        public FunctionErrorType(string parameters, ReferenceProviderList providers)
        {

            _providers = providers;
            // Snapshot of the provider list's exception count, so exceptions added while resolving
            // the parameters can be told apart from ones already recorded.
            var exceptionCount = providers.ExceptionCount;
            try
            {
                ResolveParameters(parameters, providers);
            }
            catch (FunctionHasNotApplicableException)
            {
                // A not-applicable failure while resolving becomes code 7; returning here skips
                // the parameter count check, and ToNumberValue returns this code before it reads
                // Parameters.
                _ctorResult = 7.0m;
                return;
            }
            catch (Exception)
            {
                // Any other resolution failure becomes the generic code 3.
                _ctorResult = 3.0m;
                return;
            }

            // Resolving may record errors on the providers instead of throwing; for example, a
            // count of 2 before and 3 after removes one exception and stores code 3, so the
            // recorded error is consumed here and reported as a code.
            if (providers.ExceptionCount != exceptionCount)
            {
                // remove any reference exception
                providers.RemoveException(providers.ExceptionCount - exceptionCount);
                _ctorResult = 3.0m;
                return;
            }

            // make sure parameters count is correct
            if (Parameters.Count != 1)
            {
                // Only reached when resolution succeeded, so a wrong argument count is still
                // raised as a usage exception rather than turned into an error code.
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return ToNumberValue();
        }

        /// <summary>
        /// Returns the stored constructor code first. A collection argument is then scanned element
        /// by element, and the first element that throws, or that is a reference with an error,
        /// decides the code. A single argument is evaluated and, if it is a reference, its
        /// ErrorType is read. If nothing shows an error, the method throws a not-applicable
        /// exception, so an argument without an error yields an error rather than a number.
        /// </summary>
        public override decimal ToNumberValue()
        {
            if (_ctorResult != 0.0m)
            {
                return _ctorResult;
            }
            if (Parameters[0].IsCollection)
            {
                var enumerator = Parameters[0].GetEnumerator();
                while (enumerator.MoveNext())
                {
                    // Only elements whose type is not yet known are evaluated; evaluation surfaces
                    // their error as an exception, and each caught exception type maps to its
                    // code.
                    if (enumerator.Current.ReturnType == Identities.Unknown)
                    {
                        try
                        {
                            enumerator.Current.ToValue();
                        }
                        catch (FunctionHasNullResultException)
                        {
                            return 1.0m;
                        }
                        catch (DivideByZeroException)
                        {
                            return 2.0m;
                        }
                        catch (OverflowException)
                        {
                            return 5.0m;
                        }
                        catch (UnknownReferenceException)
                        {
                            return 5.0m;
                        }
                        catch (FunctionHasNotApplicableException)
                        {
                            return 7.0m;
                        }
                        catch
                        {
                            return 3.0m;
                        }
                        // Evaluation succeeded, but any exception recorded on the providers, not
                        // just a new one, still counts as an error and gives 3.
                        if (_providers.ExceptionCount != 0)
                        {
                            // there was some other error
                            return 3.0m;
                        }
                    }
                    // A reference element carries its error state directly; for example a
                    // reference holding DivisionByZero returns 2, while None or an unlisted value
                    // moves on to the next element.
                    if (enumerator.Current is CalculationReference)
                    {
                        var errorType = (enumerator.Current as CalculationReference).ErrorType;
                        switch (errorType)
                        {
                            case ErrorType.None:
                                break;
                            case ErrorType.Null:
                                return 1.0m;
                            case ErrorType.DivisionByZero:
                                return 2.0m;
                            case ErrorType.Value:
                                return 3.0m;
                            case ErrorType.Reference:
                                return 4.0m;
                            case ErrorType.Name:
                                return 5.0m;
                            case ErrorType.Number:
                                return 6.0m;
                            case ErrorType.NotApplicable:
                                return 7.0m;
                            default:
                                break;
                        }
                    }
                }
                // No element showed an error, so the result is not applicable; the collection
                // branch never reaches the final evaluation below.
                throw new FunctionHasNotApplicableException(_functionName);
            }
            else
            {
                // not a collection
                if (Parameters[0].ReturnType == Identities.Unknown)
                {
                    // Here only null, divide-by-zero and not-applicable exceptions get their own
                    // codes; every other exception, overflow and unknown reference included, gives
                    // 3.
                    try
                    {
                        Parameters[0].ToValue();
                    }
                    catch (FunctionHasNullResultException)
                    {
                        return 1.0m;
                    }
                    catch (DivideByZeroException)
                    {
                        return 2.0m;
                    }
                    catch (FunctionHasNotApplicableException)
                    {
                        return 7.0m;
                    }
                    catch
                    {
                        return 3.0m;
                    }
                    if (_providers.ExceptionCount != 0)
                    {
                        // there was some other error
                        return 3.0m;
                    }
                }
                // A reference argument is settled by its ErrorType alone: a listed error returns
                // its code, and None throws not applicable without the final evaluation.
                if (Parameters[0].IsReference)
                {
                    // The cast requires that a parameter reporting IsReference is a
                    // CalculationIdentity.
                    var identity = (CalculationIdentity)Parameters[0];
                    switch (identity.Reference.ErrorType)
                    {
                        case ErrorType.None:
                            break;
                        case ErrorType.Null:
                            return 1.0m;
                        case ErrorType.DivisionByZero:
                            return 2.0m;
                        case ErrorType.Value:
                            return 3.0m;
                        case ErrorType.Reference:
                            return 4.0m;
                        case ErrorType.Name:
                            return 5.0m;
                        case ErrorType.Number:
                            return 6.0m;
                        case ErrorType.NotApplicable:
                            return 7.0m;
                        default:
                            break;
                    }
                    throw new FunctionHasNotApplicableException(_functionName);
                }
            }

            // final check, cause any errors
            try
            {
                // Reached only for an argument that is neither a collection nor a reference. It is
                // evaluated here so any error shows up as an exception; an argument of unknown
                // type was already evaluated above, so it is evaluated a second time. If no
                // exception occurs, the throw below makes the result not applicable.
                Parameters[0].ToValue();
            }
            catch (FunctionHasNullResultException)
            {
                return 1.0m;
            }
            catch (DivideByZeroException)
            {
                return 2.0m;
            }
            catch (OverflowException)
            {
                return 5.0m;
            }
            catch (UnknownReferenceException)
            {
                return 5.0m;
            }
            catch (FunctionHasNotApplicableException)
            {
                return 7.0m;
            }
            catch
            {
                return 3.0m;
            }
            throw new FunctionHasNotApplicableException(_functionName);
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
            return "ERROR.TYPE(error)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns a number corresponding to the error type.";
        }


    }
}

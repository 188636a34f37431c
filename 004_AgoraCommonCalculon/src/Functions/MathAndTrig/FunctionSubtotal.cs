/*
 * Evaluates SUBTOTAL by reading a style number from the first argument and passing the remaining
 * arguments to a newly built aggregate function, such as average, count, sum, product or variance,
 * whose value it returns. The constructor checks the shape of the arguments and records most
 * problems on the provider list. ToValue does the evaluation on each call. The result type depends
 * on the chosen style, so ReturnType reports Unknown until ToValue has run and then reports the
 * delegate's type. Styles 101 to 111 also switch the data arguments to ignore hidden values.
 */
using System;
using System.Collections.Generic;
using Agora.Common.Calculon;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    internal class FunctionSubtotal : FunctionBase
    {
        private const string _functionName = "SUBTOTAL";
        /// <summary>
        /// Kept so that ToValue can pass the same provider list to each aggregate function it
        /// builds.
        /// </summary>
        private ReferenceProviderList _providers;

        //Cache
        private Identities _returnType = Identities.Unknown;

        public FunctionSubtotal(string parameters, ReferenceProviderList providers)
        {
            //Resolve parameters
            ResolveParameters(parameters, providers);
            _providers = providers;

            // Fewer than two arguments throws at once. The type problems below are only added to
            // the provider list, so construction still succeeds with them.
            if (Parameters.Count < 2)
                throw new InvalidFunctionParameterException(_functionName, "Requires 2 or more parameters");
            else
            {
                // The style must be a number or Unknown. An Unknown style is checked again in
                // ToValue, after it has been evaluated.
                if (!((Parameters[0].ReturnType == Identities.Number) | (Parameters[0].ReturnType == Identities.Unknown)))
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)"));
                for (int i = 1; i < Parameters.Count; i++)
                {

                    // Each data argument must be a reference or a collection. The message numbers
                    // arguments from one, so i = 1 reports "Parameter 2".
                    if (!Parameters[i].IsReference && !Parameters[i].IsCollection)
                    {
                        providers.AddException(new InvalidFunctionParameterException(_functionName, "Only references are supported (Parameter " + (i + 1).ToString() + ")"));
                    }
                }
            }
        }

        #region Function overrides
        /// <summary>
        /// string DisplayFunction()
        /// </summary>
        /// <returns></returns>
        public override string Display()
        {
            //Returns a representation of the function for display on screen only. This
            //function will not be used in the calculation.
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            Calculatable returnValue = null;
            FunctionSubtotalStyle subFunction;
            object subStyleObject;
            // An Unknown style only gets its type by being evaluated, so ToValue runs first and
            // ReturnType is read afterwards.
            if(Parameters[0].ReturnType== Identities.Unknown)
            {
                subStyleObject = Parameters[0].ToValue();
                if (Parameters[0].ReturnType != Identities.Number)
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)");
                // The boxed value is unboxed as decimal and truncated to int before the enum cast,
                // so 9.7 selects style 9.
                subFunction = (FunctionSubtotalStyle)(int)(decimal)subStyleObject;
            }
            else
            subFunction = (FunctionSubtotalStyle)Parameters[0].ToNumberValue();

            //Styles 101 to 111 ignore hidden values
            //Subtract 100 from the enum
            if((int)subFunction>=101 && (int)subFunction <=111)
            {
                // The flag is set on the data argument objects themselves, so it stays set on them
                // after this call.
                for (int i = 1; i <Parameters.Count; i++)
                    Parameters[i].IgnoreHiddenValues = true;
                // Maps each hidden-ignoring style onto its base style, so 109 becomes 9 before the
                // switch below.
                subFunction = (FunctionSubtotalStyle)((int)subFunction - 100);
            }

            //Cache RemoveAt to save time
            List<Calculatable> cache = new List<Calculatable>(Parameters);
            // Removes the style argument from the copy, leaving only data arguments while
            // Parameters keeps all of them.
            cache.RemoveAt(0);

            object returnObjectValue;
            // A new aggregate function is built on every evaluation, from the copied argument list
            // and the stored providers.
            switch (subFunction)
            {
                case FunctionSubtotalStyle.Average:
                    returnValue = new Agora.Common.Calculon.Functions.Statistical.FunctionAverage(cache, _providers);
                    break;
                case FunctionSubtotalStyle.Count:
                    returnValue = new Agora.Common.Calculon.Functions.Statistical.FunctionCount(cache, _providers);
                    break;
                case FunctionSubtotalStyle.CountA:
                    // CountA is the only style that receives an extra true argument.
                    returnValue = new Agora.Common.Calculon.Functions.Statistical.FunctionCountA(cache, _providers, true);
                    break;
                case FunctionSubtotalStyle.Max:
                    returnValue = new Agora.Common.Calculon.Functions.Statistical.FunctionMax(cache, _providers);
                    break;
                case FunctionSubtotalStyle.Min:
                    returnValue = new Agora.Common.Calculon.Functions.Statistical.FunctionMin(cache, _providers);
                    break;
                case FunctionSubtotalStyle.Product:
                    returnValue = new Agora.Common.Calculon.Functions.MathAndTrig.FunctionProduct(cache, _providers);
                    break;
                case FunctionSubtotalStyle.StDev:
                    returnValue = new Agora.Common.Calculon.Functions.Statistical.FunctionStDev(cache, _providers);
                    break;
                case FunctionSubtotalStyle.StDevP:
                    returnValue = new Agora.Common.Calculon.Functions.Statistical.FunctionStDevP(cache, _providers);
                    break;
                case FunctionSubtotalStyle.Sum:
                    returnValue = new Agora.Common.Calculon.Functions.MathAndTrig.FunctionSum(cache, _providers);
                    break;
                case FunctionSubtotalStyle.Var:
                    returnValue = new Agora.Common.Calculon.Functions.Statistical.FunctionVar(cache, _providers);
                    break;
                case FunctionSubtotalStyle.VarP:
                    returnValue = new Agora.Common.Calculon.Functions.Statistical.FunctionVarP(cache, _providers);
                    break;
                // Any style left without a case here, after the 101 to 111 reduction, ends
                // evaluation with a plain Exception.
                default:
                    throw new Exception("Function Type Has Not Been Implement Yet");
            }
            returnObjectValue = returnValue.ToValue();
            // Records the delegate's type so that ReturnType, read after this call, matches the
            // value just returned.
            _returnType = returnValue.ReturnType;
            return returnObjectValue;
        }

        /// <summary>
        /// Calculatable.Identities ReturnType
        /// </summary>
        public override Identities ReturnType
        {
            get
            {
                // Returns the data type that the function resolves into. This
                // function does not check for the integrity of the function, but
                // assumes it has been checked earlier.
                return _returnType;
            }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "SUBTOTAL(style, numberCollection1, [numberCollection2], ...)";
        }

        public override bool IsAggregator
        {
            get
            {
                return true;
            }
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns a subtotal of collections of numbers using the style provided.";
        }

        #endregion
    }
}

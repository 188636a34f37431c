#region --- UsingDirectives ---

using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

#endregion

namespace Agora.Common.Calculon.Functions.Statistical
{
    /// <summary>
    /// Averages only numeric arguments. Strings, dates and Booleans are silently skipped and do not
    /// add to the divisor.
    /// </summary>
    internal class FunctionAverage:FunctionBase
    {
        #region --- Fields ---

        private const string _functionName = "AVERAGE";
        
        private bool _isNoNonEmptyCollectionsDetected;
        private bool _isSubtotalMode;
        
        #endregion
        
        #region --- Constructors ---

        /// <summary>
        /// The internal constructor is always used in subtotal mode. Scalars flagged
        /// IgnoreHiddenValues are then skipped.
        /// </summary>
        internal FunctionAverage(List<Calculatable> parameters, ReferenceProviderList providers)
        {
            //Used to construct an internal temp function. Skips calculation reference resolution step.
            Parameters = parameters;
            _isSubtotalMode = true;
            Validate(providers);
        }
        
        public FunctionAverage(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);
            Validate(providers);
        }
        
        #endregion
        
        #region --- Methods ---
        
        private void Validate(ReferenceProviderList providers)
        {
            if (Parameters.Count == 0)
            {
                throw new InvalidFunctionParameterException(_functionName,
                    "Requires 1 or more parameters");
            }
        }
        
        public override string Display()
        {
            return DisplayFunction(_functionName);
        }
        
        public override object ToValue()
        {
            // ToNumberValue must run first, because it sets the empty-collection flag that is
            // tested next.
            decimal? result = ToNumberValue(); 
            
            if (_isNoNonEmptyCollectionsDetected)
            {   //If nothing but empty collections, return empty (null).   
                return null;
            }
            
            return result;
        }
        
        public override decimal ToNumberValue()
        {
            decimal result = new decimal(0);
            decimal divisor = new decimal(0);
            object rawValue;
            bool isReferencePresent = false;
            
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                {
                    IEnumerator<Calculatable> enumerator = Parameters[i].GetEnumerator();
                    
                    // The flag stays true only if every collection before any element was seen was
                    // empty. Any element clears it.
                    if (!isReferencePresent && Parameters[i].GetEnumeratorSize == 0)
                    {
                        _isNoNonEmptyCollectionsDetected = true;
                    }

                    while(enumerator.MoveNext())
                    {
                        isReferencePresent = true;
                        
                        _isNoNonEmptyCollectionsDetected = false;

                        if (!((enumerator.Current as CalculationReference).IsEmpty))
                        {
                            // An Unknown type is evaluated to learn its real type. Only results
                            // that resolve to Number are summed.
                            switch (enumerator.Current.ReturnType)
                            {
                                case Identities.Number:
                                    result += enumerator.Current.ToNumberValue();
                                    divisor ++;
                                    break;
                                case Identities.Unknown:
                                    rawValue = enumerator.Current.ToValue();
                            
                                    if (enumerator.Current.ReturnType == Identities.Number)
                                    {
                                        result += (decimal)rawValue;
                                        divisor ++;
                                    }
                                    break;
                            }
                        }
                    }
                }
                else
                {
                    if (!(_isSubtotalMode && Parameters[i].IgnoreHiddenValues))
                    {
                        // The cast to CalculationIdentity depends on IsReference. Empty referenced
                        // cells are excluded from both the sum and the divisor.
                        if (!Parameters[i].IsReference || 
                            (Parameters[i].IsReference && 
                             !((CalculationIdentity)Parameters[i]).Reference.IsEmpty))
                        {
                            switch (Parameters[i].ReturnType)
                            {
                                case Identities.Number:
                                    result += Parameters[i].ToNumberValue();
                                    divisor ++;
                                    break;
                                case Identities.Unknown:
                                    rawValue = Parameters[i].ToValue();
                            
                                    if (Parameters[i].ReturnType == Identities.Number)
                                    {
                                        result += (decimal)rawValue;
                                        divisor ++;
                                    }
                                    break;
                            }
                        }
                    }
                }
            }

            //No numeric values: return zero instead of dividing by zero
            return divisor == new decimal(0, 0, 0, false, 1) ? new decimal(0, 0, 0, false, 1) : result / divisor;
        }

        #endregion
        
        
        #region --- Properties ---

        public override Identities ReturnType { get { return Identities.Number; } }

        #endregion
        
        
        #region --- Static Information ---
        
        public override int ParameterDescriptionCount { get { return 1; } }
        
        public override string GetParameterDescriptionAt(int index)
        {
            return "AVERAGE(number1, [number2], ...)";
        }

        public override bool IsAggregator { get { return true; } }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the average of numeric arguments.";
        }
        #endregion
    }
}

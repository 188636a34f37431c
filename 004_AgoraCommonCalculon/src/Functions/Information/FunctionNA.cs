/*
 * Implements NA(), a function of no arguments whose evaluation always throws
 * FunctionHasNotApplicableException. ISNA, ISERR, ISERROR and ERROR.TYPE catch that exception as
 * the not-applicable error, which ERROR.TYPE reports as code 7.
 */
namespace Agora.Common.Calculon.Functions.Information
{
    internal class FunctionNA : FunctionBase
    {

        private const string _functionName = "NA";

        public FunctionNA(string parameters, ReferenceProviderList providers)
        {
            var exceptionCount = providers.ExceptionCount;

            // Resolving still runs so that any argument supplied is counted and rejected below.
            ResolveParameters(parameters, providers);

            // make sure parameters count is correct
            if (Parameters.Count != 0)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 0 parameters");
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

        /// <summary>
        /// ToValue routes here, so every evaluation of NA() ends in this exception instead of
        /// producing a boolean.
        /// </summary>
        public override bool ToBooleanValue()
        {
            throw new FunctionHasNotApplicableException(_functionName);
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
            return "NA()";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns #N/A.";
        }

        /// <summary>
        /// Reports false; the outcome is the same exception on every evaluation.
        /// </summary>
        public override bool IsVolatile
        {
            get
            {
                return false;
            }
        }

    }
}

/*
 * Returns its single parameter when it is text, and an empty string for any other type. An Unknown
 * parameter is evaluated first and its type read again.
 */
using System;

namespace Agora.Common.Calculon.Functions.Text
{
    class FunctionT : FunctionBase
    {
        const string _functionName = "T";

        public FunctionT(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            if (Parameters.Count != 1)
                throw new InvalidFunctionParameterException("T", "Requires 1 parameter.");

            if (Parameters[0].IsCollection)
                providers.AddException(new InvalidFunctionParameterException("T", "Only single value references are supported"));
        }

        public override string Display()
        {
            return DisplayFunction("T");
        }

        public override object ToValue()
        {
            return ToStringValue();
        }

        public override string ToStringValue()
        {
            object paramValue;
            string strValue;

            // A String parameter is read through ToStringValue; an Unknown one is evaluated and
            // cast only if it then reports String.
            switch (Parameters[0].ReturnType)
            {
                case Identities.String:
                    strValue = Parameters[0].ToStringValue();
                    break;
                case Identities.Unknown:
                    paramValue = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.String)
                        strValue = (string)paramValue;
                    else
                        strValue = ""; // not a string
                    break;
                default: // not a string
                    strValue = "";
                    break;
            }

            return strValue;
        }

        /// <summary>
        /// Always String, even when a number or boolean parameter turns the result into "".
        /// </summary>
        public override Identities ReturnType
        {
            get
            {
                return Identities.String;
            }
        }

        public override int ParameterDescriptionCount => 1;

        public override string GetParameterDescriptionAt(int index)
        {
            return $"{_functionName}(value)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the value of a text value, or an empty string for non-text values.";
        }
    }
}

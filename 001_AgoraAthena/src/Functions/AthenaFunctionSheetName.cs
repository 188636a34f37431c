/*
 * Implements SHEETNAME. Called with no argument, it returns the name of the calling cell's sheet.
 * Given a reference, it returns the sheet of the referenced cell, or of the first cell of a range
 * or named range. The function reports itself as volatile and as an aggregator, and its result is
 * always a string.
 */
using Agora.Common.Calculon;
using Agora.Common.Calculon.Calculations;
using Agora.Athena.Datasources;
using Agora.Athena.References;
using System;

namespace Agora.Athena.Functions
{
    internal class AthenaFunctionSheetName : FunctionBase
    {
        const string _functionName = "SHEETNAME";

        private AthenaCell _caller;

        public AthenaFunctionSheetName(string parameters, ReferenceProviderList providers, AthenaCell caller)
        {
            ResolveParameters(parameters, providers);
            _caller = caller;

            // More than one parameter throws at construction, while zero is allowed and means the
            // caller's own sheet.
            if (Parameters.Count > 1)
                throw new InvalidFunctionParameterException(_functionName, "Requires at least 0 and at most 1 parameters.");

            for (int i = 0; i < Parameters.Count; i++)
            {
                // A non-reference parameter, such as a literal string, is recorded on the provider
                // list instead of thrown, so construction still succeeds and the error surfaces
                // through providers.
                if (!Parameters[i].IsCollection && !Parameters[i].IsReference)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only references are supported (Parameter " + (i + 1).ToString() + ")"));
            }
        }

        public override bool IsVolatile
        {
            get
            {
                return true;
            }
        }

        public override bool IsAggregator
        {
            get
            {
                return true;
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return ToStringValue();
        }

        public override string ToStringValue()
        {
            // For a named range only the start cell of its first range counts, so a name covering
            // two sheets reports the first one. The checks compare exact types with GetType, so
            // any other reference type falls through to the Internal Error exception.
            if (Parameters.Count == 0) return _caller.Sheet.Name;
            else if (Parameters[0].IsCollection)
                return ((AthenaReferenceRange)((CalculationIdentity)Parameters[0]).Reference).StartCell.Sheet.Name;
            else if (((CalculationIdentity)Parameters[0]).Reference.GetType() == typeof(AthenaReferenceCell))
                return ((AthenaReferenceCell)((CalculationIdentity)Parameters[0]).Reference).Cell.Sheet.Name;
            else if (((CalculationIdentity)Parameters[0]).Reference.GetType() == typeof(AthenaReferenceNamedRange))
                return ((AthenaReferenceNamedRange)((CalculationIdentity)Parameters[0]).Reference).GetRanges()[0].StartCell.Sheet.Name;
            else throw new InvalidFunctionParameterException(_functionName, "Internal Error");
        }

        public override Identities ReturnType
        {
            get { return Identities.String; }
        }

        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "SHEETNAME([reference])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the name of the active sheet.\nIf a reference is provided it returns the name of the sheet that contains the reference.";
        }
    }
}

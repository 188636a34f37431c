/*
 * Maps a function name from a formula to the Athena calculation object that implements it. The
 * match is exact and case-sensitive. Each name handled here sets wasResolved, and every other name
 * is passed to the sheet's parent reference provider. The sqslink and sqsreport cases also flag
 * the calling cell as holding SQS queries. The ag_ variants first rewrite their parameters through
 * AthenaAgoraQueryConvertor.
 */
using System;
using Agora.Athena.Datasources;
using Agora.Common.Calculon;
using Agora.Athena.Functions.SQS;

namespace Agora.Athena.Functions
{
    internal class AthenaFunctionFactory
    {
        public static Calculatable ResolveFunction(string functionName, string parameters, ref bool wasResolved, ReferenceProviderList providers, AthenaCell cell, Calculatable sender)
        {
            switch (functionName)
            {
                case "serial":
                    wasResolved = true;
                    // The serial function is the only one here that receives the sheet's 1904
                    // date-mode option when it is built.
                    return new AthenaFunctionSerial(parameters, providers, cell.Sheet.OptionsProvider.AthenaOptions.Is1904DateMode);
                case "sqs":
                    // Throwing here keeps "sqs" from reaching the default branch, so the parent
                    // provider is never asked and wasResolved stays as it was.
                    throw new Exception("Depricated Function Use SQSLink()");
                case "sheetname":
                    wasResolved = true;
                    return new AthenaFunctionSheetName(parameters, providers, cell);
                case "sqslink":
                    wasResolved = true;
                    cell.ContainsSQSQueries = true;
                    return new AthenaFunctionSQSLink(parameters, providers, cell);
                case "ag_dtlk":
                case "ag_smlk":
                    wasResolved = true;
                    // Both names build the same link function, and the decoder's flag is true only
                    // for ag_dtlk. These cases do not set ContainsSQSQueries here; the link's
                    // ToValue sets it after a non-empty result.
                    return new AthenaFunctionSQSLink(AthenaAgoraQueryConvertor.DecodeSQSLinksFromAgora(parameters, cell, functionName.Equals("ag_dtlk")), providers, cell);
                case "sqsreport":
                    wasResolved = true;
                    cell.ContainsSQSQueries = true;
                    return new AthenaFunctionSQSReport(parameters, providers, cell);
                case "ag_dtrt":
                case "ag_smrt":
                    wasResolved = true;
                    return new AthenaFunctionSQSReport(AthenaAgoraQueryConvertor.DecodeSQSReportsFromAgora(parameters, cell), providers, cell);

                #region TEXT
                case "text":
                    wasResolved = true;
                    return new AthenaFunctionText(parameters, providers);
                case "display":
                    wasResolved = true;
                    return new AthenaFunctionDisplay(parameters, providers);
                case "search":
                    wasResolved = true;
                    return new AthenaFunctionSearch(parameters, providers);
                case "searchb":
                    wasResolved = true;
                    return new AthenaFunctionSearchB(parameters, providers);
                #endregion
                case "hyperlink":
                    wasResolved = true;
                    return new AthenaFunctionHyperlink(cell, parameters, providers);
                default:
                    // The parent provider gets the original sender rather than the cell and
                    // decides wasResolved itself.
                    return cell.Sheet.ParentReferenceProvider.ResolveFunction(functionName, parameters, ref wasResolved, providers, sender);
            }
        }
    }
}

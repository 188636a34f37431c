/*
 * Writes the result of a report filter request. For each report it first builds a URL from the
 * request's URL parameters plus that report's variables and GUID. It then maps the reports to
 * FilterReportsResponseDefinition entries and passes the list to the base writer.
 */
using System.Collections.Generic;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers.FilterReports;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services;
using Torvodex.onVision.WebServices.Services;

namespace Torvodex.onVision.WebServices.Handlers.FilterReports
{
    class ResponseWriter : ResponseWriterBase
    {
        public const string METADATARESPONSE_PARAM_NAME = "MetaDataResponse.FilterReports";

        private List<Report> _results;
        private UrlParameters _parameters;

        public ResponseWriter(List<Report> results, UrlParameters parameters)
        {
            _results = results;
            _parameters = parameters;
        }

        public override string ResponseParameterName
        {
            get { return METADATARESPONSE_PARAM_NAME; }
        }

        public override void Write()
        {
            // Must run before the loop, since the loop copies report.Url, which only
            // CreateReportUrls sets.
            CreateReportUrls();

            List<FilterReportsResponseDefinition> list = new List<FilterReportsResponseDefinition>();
            foreach (Report report in _results)
            {
                // Default is false for every entry.
                FilterReportsResponseDefinition frrd = new FilterReportsResponseDefinition()
                {
                    Description = report.Description,
                    UniqueName = report.UniqueName,
                    Name = report.Name,
                    Id = report.Id,
                    Url = report.Url,
                    Default = false
                };
                list.Add(frrd);
            }
            WriteResultsToResponse(list);
        }

        private void CreateReportUrls()
        {
            IUrlBuilder builder = ServiceLocator.Instance.GetService<IUrlBuilder>();

            UrlParameters parameters;
            foreach (Report report in _results)
            {
                // Every report starts from its own Clone of the request parameters, and its
                // variables and GUID are added to that clone.
                parameters = (UrlParameters)_parameters.Clone();

                foreach (Variable variable in report.Variables)
                {
                    // New Variable objects with the same name and value are added instead of the
                    // report's own instances.
                    parameters.ReportVariables.Add(new Variable { VariableName = variable.VariableName, VariableValue = variable.VariableValue });
                }

                parameters.ReportGuid = report.Id;
                report.Url = builder.GetUrlWithOutInstanceId(parameters);
            }
        }
    }
}

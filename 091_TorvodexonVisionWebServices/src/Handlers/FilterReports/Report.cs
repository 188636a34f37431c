/*
 * Holds one report's identity, name, description, unique name, URL, type and variables as plain
 * settable properties.
 */
using System.Collections.Generic;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services;
using Torvodex.onVision.WSDataProvider.Reports;

namespace Torvodex.onVision.WebServices.Handlers.FilterReports
{
    class Report
    {
        public Report()
        {
            // Starting with an empty list lets callers add variables without a null check.
            Variables = new List<Variable>();
        }

        public string Id { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public string UniqueName { get; set; }
        public string Url { get; set; }
        public ReportType Type { get; set; }
        public List<Variable> Variables { get; set; }
    }
}

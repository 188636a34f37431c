/*
 * Sends a "FilterReports" command whose parameters carry a serialized report filter, then turns
 * the server's reply into report metadata. The constructor stores the filter,
 * OnWriteParametersNodeChildren embeds it when the base command builds the request, and Execute
 * runs the base command and loads the returned XML.
 */
using System;
using System.Text;
using Torvodex.onVision.WebServices.Commands;
using Torvodex.onVision.WebServices;

using ReportMetadatas = Torvodex.onVision.WSDataProvider.Reports.ReportMetadatas;

namespace Torvodex.onVision.WebServices.Application.Classes.Commands
{
    public class FilterReportsCommand : Command
    {
        private Torvodex.onVision.WSDataProvider.Reports.ReportFilter m_reportFilter;

        public FilterReportsCommand(Torvodex.onVision.WSDataProvider.Reports.ReportFilter reportFilter)
            : base()
        {
            this.m_sCommandId = "FilterReports";
            this.m_sDescription = "Filters a list of reports below a certain folder.";
            m_reportFilter = reportFilter;
        }

        /// <summary>
        /// WriteParameters
        /// </summary>
        /// <param name="buffer">The buffer</param>
        protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
        {
            base.OnWriteParametersNodeChildren(ref buffer);
            buffer.Append(@"<Filter>");
            // The filter's own Save produces XML, which is appended without escaping because it is
            // markup that must stay nested inside the Filter element.
            buffer.Append(((Torvodex.onVision.WSDataProvider.XmlObject)m_reportFilter).Save());
            buffer.Append(@"</Filter>");
        }

        /// <summary>
        /// Executes the command on the server.
        /// </summary>
        /// <returns>The status of the execution</returns>
        public CommandStatus Execute(out ReportMetadatas reports)
        {
            // Set first so that reports is null whenever execution or parsing throws.
            reports = null;

            try
            {
                string result = String.Empty;
                base.Execute(out result);

                reports = Torvodex.onVision.WSDataProvider.XmlObject.Load<ReportMetadatas>(result);
            }
            catch (System.Exception ex)
            {
                // Failures are recorded on Result rather than thrown; callers learn the outcome
                // from the returned Status.
                this.Result.AddError(ex);
            }

            return this.Status;
        }
    }
}

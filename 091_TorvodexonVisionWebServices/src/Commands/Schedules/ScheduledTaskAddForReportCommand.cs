/*
 * Sends ScheduledTask_AddForReport for one report id and turns the text reply into a
 * ScheduledTaskDefinition. The report id is written into a ReportID element after the base
 * parameters. Execute calls the two-output overload, discards the second output and deserializes
 * the first with XmlObject.Load.
 */
using System;
using System.Text;
using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WSDataProvider.Schedules;

namespace Torvodex.onVision.WebServices.Commands.Schedules
{
    public class ScheduledTaskAddForReportCommand : InstanceDependantCommand
    {
        public ScheduledTaskAddForReportCommand(string reportId)
        {
            m_sCommandId = "ScheduledTask_AddForReport";
            m_sReportID = reportId;
        }

        protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
        {
            base.OnWriteParametersNodeChildren(ref buffer);

            buffer.Append("<ReportID>");
            buffer.Append(m_sReportID);
            buffer.Append("</ReportID>");

        }

        public CommandStatus Execute(out ScheduledTaskDefinition taskDef)
        {
            taskDef = null;
            try
            {
                string temp;
                object ignored;
                this.Execute(out temp, out ignored);

                // If execution or deserialization throws, taskDef stays null and the error is
                // added to Result; the caller reads the outcome from Status.
                taskDef = XmlObject.Load<ScheduledTaskDefinition>(temp);
            }
            catch (Exception x)
            {
                this.Result.AddError(x);
            }

            return this.Status;
        }
        private string m_sReportID;
    }
}

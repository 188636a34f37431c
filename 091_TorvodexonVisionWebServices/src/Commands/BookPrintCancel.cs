using System;
using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
    /// <summary>
    /// Command to book print cancel
    /// </summary>
    public class BookPrintCancel : BookPrintCommand
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public BookPrintCancel()
        {
            m_sCommandId = "BookPrintWizard_Cancel";
            m_sDescription = "Cancels the current Book Print operation.";
        }

        /// <summary>
        /// Serializes the Command Tag's child nodes to xml string.
        /// </summary>
        /// <returns></returns>
        override protected void OnWriteParametersNodeChildren(ref StringBuilder buffer)
        {
            // Nothing is added beyond the base parameters.
            base.OnWriteParametersNodeChildren(ref buffer);
        }

        /// <summary>
        /// Execute
        /// </summary>
        /// <returns></returns>
        public CommandStatus Execute()
        {
            // Exceptions are stored in Result instead of being thrown, so callers must check the
            // returned Status.
            try
            {
                base.Execute();
            }
            catch (Exception ex)
            {
                Result.AddError(ex);
            }
            return Status;
        }

    }
}

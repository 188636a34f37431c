using System;
using Torvodex.onVision.ScheduledTasks.Resources;

namespace Torvodex.onVision.ScheduledTasks.Validators
{
    /// <summary>
    /// Validation rules of the export output (ScheduledTaskExport).
    /// </summary>
    public class ScheduledTaskExportValidator : Validator
    {
        /// <summary>
        /// At least one of To, Cc and Bcc must hold an address; otherwise all three fields show the
        /// error.
        /// </summary>
        public bool EmailToOrEmailCcOrEmailBccMustBeSet(string emailToProperty, string emailCcProperty, string emailBccProperty,
            string emailTo, string emailCc, string emailBcc)
        {
            bool valid = !String.IsNullOrWhiteSpace(emailTo) || !String.IsNullOrWhiteSpace(emailCc) || !String.IsNullOrWhiteSpace(emailBcc);
            string message = ScheduledTasksEditorStrings.VALIDATION_REQUIRED_EMAILRECIPIENT;
            SetResult(emailToProperty, message, valid);
            SetResult(emailCcProperty, message, valid);
            SetResult(emailBccProperty, message, valid);
            return valid;
        }
    }
}

/*
 * Extends the generated Notification contract with dirty tracking that covers its address and
 * attachment lists, and with validation for e-mail notifications. IsDirty ORs the object's own
 * flag with the flag of each non-null list, and ResetDirtyFlag clears the same set. A notification
 * therefore counts as modified when any of its parts changed. ScheduledTaskDefinition reads both
 * members through its Notification-typed property and calls Validate from its own Validate.
 */
using System;
using Torvodex.onVision.ScheduledTasks.Common;
using Torvodex.onVision.ScheduledTasks.Resources;
using System.Windows;
using Torvodex.onVision.ScheduledTasks.ViewModels;
using System.ComponentModel.DataAnnotations;
using Torvodex.onVision.ScheduledTasks.ScheduledTasksService;

namespace Torvodex.onVision.ScheduledTasks.ScheduledTasksService
{
    public class EMailAddress
    {
    }

    public partial class Notification : Torvodex.onVision.ScheduledTasks.ScheduledTasksService.Base
    {
        #region Dirty Flag

        /// <summary>
        /// Declared with new rather than override, so this version runs only through a
        /// Notification-typed reference; a call through a base-typed reference reaches base.IsDirty
        /// alone. Null lists are skipped, so an absent list never makes the object dirty.
        /// </summary>
        new public bool IsDirty
        {
            get
            {
                return ((base.IsDirty == true)
                   || ((EMails != null) && (EMails.IsDirty == true))
                   || ((EmailTotalAddressList != null) && (EmailTotalAddressList.IsDirty == true))
                   || ((EmailAttachmentsByDefaultList != null) && (EmailAttachmentsByDefaultList.IsDirty == true))
                   || ((EmailAttachmentsByServerList != null) && (EmailAttachmentsByServerList.IsDirty == true))
                   || ((EmailAttachmentsRecipientsList != null) && (EmailAttachmentsRecipientsList.IsDirty == true))
                   || ((EmailNoAttachmentsList != null) && (EmailNoAttachmentsList.IsDirty == true))
                   || ((EmailCc != null) && (EmailCc.IsDirty == true))
                   || ((EmailFrom != null) && (EmailFrom.IsDirty == true))
                   || ((EmailTo != null) && (EmailTo.IsDirty == true))
                   || ((EmailBcc != null) && (EmailBcc.IsDirty == true))
                   || ((EmailByDefaultList != null) && (EmailByDefaultList.IsDirty == true))
                   || ((EmailBccList != null) && (EmailBccList.IsDirty == true))
                   || ((EmailByServerList != null) && (EmailByServerList.IsDirty == true))
                   || ((EmailByRecipientsList != null) && (EmailByRecipientsList.IsDirty == true))
                   || ((EmailCcList != null) && (EmailCcList.IsDirty == true)));
            }
            set
            {
                // Writing sets only the object's own flag and leaves the children's flags alone.
                // Assigning false therefore does not make the getter return false while any list
                // is still dirty.
                base.IsDirty = value;
            }
        }

        new public void ResetDirtyFlag()
        {
            // Also hidden with new, like IsDirty. EMails is reset item by item, while every other
            // list resets through its own ResetDirtyFlag, and null lists are skipped.
            base.IsDirty = false;

            if (EMails != null)
            {
                foreach (EMail eMail in EMails)
                {
                    eMail.ResetDirtyFlag();
                }
            }

            if (EmailTotalAddressList != null)
            {
                EmailTotalAddressList.ResetDirtyFlag();
            }

            if (EmailAttachmentsByDefaultList != null)
            {
                EmailAttachmentsByDefaultList.ResetDirtyFlag();
            }

            if (EmailAttachmentsByServerList != null)
            {
                EmailAttachmentsByServerList.ResetDirtyFlag();
            }

            if (EmailAttachmentsRecipientsList != null)
            {
                EmailAttachmentsRecipientsList.ResetDirtyFlag();
            }

            if (EmailNoAttachmentsList != null)
            {
                EmailNoAttachmentsList.ResetDirtyFlag();
            }

            if (EmailCc != null)
            {
                EmailCc.ResetDirtyFlag();
            }

            if (EmailFrom != null)
            {
                EmailFrom.ResetDirtyFlag();
            }

            if (EmailTo != null)
            {
                EmailTo.ResetDirtyFlag();
            }

            if (EmailBcc != null)
            {
                EmailBcc.ResetDirtyFlag();
            }

            if (EmailByDefaultList != null)
            {
                EmailByDefaultList.ResetDirtyFlag();
            }

            if (EmailBccList != null)
            {
                EmailBccList.ResetDirtyFlag();
            }

            if (EmailByServerList != null)
            {
                EmailByServerList.ResetDirtyFlag();
            }

            if (EmailByRecipientsList != null)
            {
                EmailByRecipientsList.ResetDirtyFlag();
            }

            if (EmailCcList != null)
            {
                EmailCcList.ResetDirtyFlag();
            }
        }
        #endregion

        #region Validation

        public bool Validate()
        {
            Boolean result = true;

            // Only e-mail notifications are checked: EmailTotalAddressList must hold at least one
            // entry, and the error is reported under TypeProxy. Every other notification type
            // passes.
            if (TypeProxy == NotificationType.Email)
            {
                result = _validator.MinLength("TypeProxy", Torvodex.onVision.ScheduledTasks.Resources.ScheduledTasksEditorStrings.VALIDATION_NOTIFICATION_EMAIL_ATTACHMENTS, EmailTotalAddressList, 1);
            }

            return result;
        }
        #endregion
    }
}

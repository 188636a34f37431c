/*
 * Decides which tree nodes pass the filter: negative IDs fail, folder nodes pass, and any other
 * node passes only when the document type found from its category reports it both publishable and
 * a primary item for the user.
 */
using System;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console.Wizards.Filters
{
    public class ReportDeskPublishableContentFilter : ReportDeskFilterBase
    {
        #region IReportDeskFilter Members
        public string Description
        {
            get
            {
                return "Hides items that cannot be published.";
            }
        }

        public string Name
        {
            get
            {
                return "Hide UnPublishable Items";
            }
        }

        /// <summary>
        /// Starts true; each Edit call inverts it, so two calls restore the original state.
        /// </summary>
        private bool _isEnabled = true;
        public bool IsEnabled
        {
            get { return _isEnabled; }
            set { _isEnabled = value; }
        }

        public bool IsDefault
        {
            get { return false; }
        }

        /// <summary>
        /// toggle isEnabled
        /// </summary>
        public void Edit(ReportDeskUser user)
        {
            // The user argument is not consulted here.
            _isEnabled = !_isEnabled;
        }

        public bool isValid(ReportDeskNode node, ReportDeskUser user)
        {
            // Ignore -2 (All Databases) and -1 (No Database Selected) items
            if (node.NodeID < 0) return false;

            // New document nodes are passed.
            if (node.Category == ReportDeskFolder.CATEGORY) return true;

            // Both checks must hold, so a publishable item that is not primary still fails.
            ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(node.Category);
            return (doc.GetIsPublishable(node, user) && doc.GetIsPrimaryItem(node, user));
        }
        #endregion

        #region IReportDeskFilter Members
        public bool IsAnd
        {
            get { return true; }
        }
        #endregion
    }
}

/*
 * Decides which report-desk nodes stay visible: folders and nodes with negative IDs always pass,
 * and other nodes pass only when their category's document says the user can save them or that
 * they have dynamic children.
 */
using System;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.GUI.Console.Wizards.Filters
{
    public class ReportDeskSaveableFilter : ReportDeskFilterBase
    {
        public string Description
        {
            get { return "Hides items that user cannot save"; }
        }
        public string Name
        {
            get { return "Hide UnSaveable Items"; }
        }

        bool _enabled = true;
        public bool IsEnabled
        {
            get { return this._enabled; }
            set { this._enabled = value; }
        }

        public bool IsDefault
        {
            get { return true; }
        }

        public bool IsAnd
        {
            get { return true; }
        }

        /// <summary>
        /// Each call flips the enabled state.
        /// </summary>
        public void Edit(ReportDeskUser user)
        {
            this._enabled = !this._enabled;
        }

        public bool isValid(ReportDeskNode node, ReportDeskUser user)
        {
            if (node.Category == ReportDeskFolder.CATEGORY)
            {
                return true;
            }

            ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(node.Category);

            // Negative IDs pass without consulting the document.
            if (node.NodeID < 0)
            {
                return true;
            }

            // Either check is enough, so an unsaveable node with dynamic children stays visible.
            return doc.GetIsSaveable(node, user) || doc.GetHasDynamicChildren(node.NodeID, user);
        }
    }
}

/*
 * A filter, on by default and combined by AND, that passes only the nodes the given user has
 * delete rights on. Edit flips it on or off.
 */
using System;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.GUI.Console.Wizards.Filters
{
    /// <summary>Hides the stored items that the user may not delete.</summary>
    public class ReportDeskDeletableFilter : ReportDeskFilterBase
    {
        public string Description
        {
            get { return "Hides items that user cannot delete"; }
        }
        public string Name
        {
            get { return "Hide UnDeletable Items"; }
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

        public void Edit(ReportDeskUser user)
        {
            // There is no editing dialog: the user argument is unused and each call just toggles
            // the filter.
            this._enabled = !this._enabled;
        }

        public bool isValid(ReportDeskNode node, ReportDeskUser user)
        {
            // Nodes with a negative NodeID are rejected before any security lookup, so NodeID -1
            // gives false for every user.
            if (node.NodeID < 0)
            {
                return false;
            }
            return ReportDeskData.HasSecurityAccess(node, user, ReportDeskSecurity.SecurityModes.CanDelete);
        }
    }
}

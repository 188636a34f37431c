using System;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;


namespace Agora.ReportDesk.GUI.Console.Wizards.Filters
{
    /// <summary>
    /// Filter contract for use in reportdesk filters.
    /// To create your own filter class implement this interface.
    /// </summary>
    public interface ReportDeskFilterBase
    {
        
        #region members

        

        /// <summary>
        /// A user friendly description of the selected options.
        /// show this string in a tooltip in the search dialogs.
        /// must contain the same string if the options haven't changed.
        /// </summary>
        string Description
        {
            // Must stay the same while the options stay the same.
            get;
        }

        /// <summary>
        /// The name of the filter, this must not exceed 30 characters in length...
        /// 
        /// </summary>
        string Name
        {
            // At most 30 characters.
            get;
        }

        /// <summary>
        /// If the filter is enabled, some default filters maybe disabled initially, so
        /// the value of this property may change initially before being provided to
        /// the UI.
        /// </summary>
        bool IsEnabled
        {
            // Only enabled filters are checked during a search; disabled ones are skipped
            // completely.
            get;
            set;
        }

        /// <summary>
        /// True if this filter is a default filter. If it is the user will not be able
        /// to remove the filter.
        /// </summary>
        bool IsDefault
        {
            get;
        }

        /// <summary>
        /// False if the filters are ORed. True if the filters are ANDed. Must always return same
        /// value as instance can be created as many times as needed by UI
        /// </summary>
        bool IsAnd
        {
            // Read for every node checked, so it must never change, or the AND and OR counts would
            // be combined inconsistently.
            get;
        }

        /// <summary>
        /// This function is called when the user presses the edit button in the UI.
        /// This is passed the current user, so that any request to the database occurr under
        /// the correct security context.
        /// </summary>
        /// <param name="user">The users who's security context to use to make requests to the database. Only valid during this call.</param>
        void Edit(ReportDeskUser user);

        /// <summary>
        /// This function is called for each node descendant of a finalized filtered nodes
        /// parents, if it returns false the child node will not be eligable to be included
        /// because it fails this particular filter.
        /// </summary>
        /// <param name="node">The node to apply the filter to.</param>
        /// <param name="user">The users who's security context should be used to make requests to the database. Only valid during this call</param>
        /// <returns>Returns true if the node matches the filter</returns>
        bool isValid(ReportDeskNode node, ReportDeskUser user);

        #endregion
        
    }
}

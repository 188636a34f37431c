using System;
using Torvodex.onVision.SpreadsheetDialogs.Resources;
using Torvodex.Reporting.Common;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// Specifies the action parameter for handling show scrollbars.
    /// </summary>
    public class ShowScrollbarsParameter : BoolParameter
    {
        /// <summary>
        /// Initializes a new instance of this class.
        /// </summary>
        /// <param name="action">action</param>
        public ShowScrollbarsParameter(IAction action)
            : base(action)
        {
            // Defaults to Yes, unlike the base class, which defaults to No.
            Bool = true;
            SetName(Strings.ACTIONS_PARAMETER_NAME_SHOWSCROLLBARS);
        }

        /// <summary>
        /// Gets parameter action type.
        /// </summary>
        public override ParameterTypes Type
        {
            get
            {
                return ParameterTypes.ShowScrollbars;
            }
        }
    }

}

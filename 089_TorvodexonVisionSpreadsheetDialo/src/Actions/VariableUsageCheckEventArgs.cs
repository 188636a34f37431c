using System.ComponentModel;

namespace Torvodex.onVision.SpreadsheetDialogs.Actions
{
    /// <summary>
    /// Carries a variable ID to a usage check; handlers set Cancel to signal the result.
    /// </summary>
    public class VariableUsageCheckEventArgs : CancelEventArgs
    {
        string _variableId;

        /// <summary>
        /// Initializes new instance of this class
        /// </summary>
        /// <param name="variableId">variable id</param>
        public VariableUsageCheckEventArgs(string variableId)
        {
             _variableId = variableId;
        }

        public string VariableId
        {
            get
            {
                return _variableId; 
            }
        }
    }
}

namespace Torvodex.onVision.WebServices.Commands
{
    /// <summary>
    /// This command initializes the information tree.
    /// </summary>
    public class InfoTreeCommand : Command
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public InfoTreeCommand()
        {
            m_sCommandId = "InfoTree";
        }

    }
}

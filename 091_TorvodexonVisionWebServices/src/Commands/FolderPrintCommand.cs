namespace Torvodex.onVision.WebServices.Commands
{
    /// <summary>
    /// The base class for all folder printing commands
    /// </summary>
    public abstract class FolderPrintCommand : InstanceDependantCommand
    {
        /// <summary>
        /// Constructor initializes superclass
        /// </summary>
        protected FolderPrintCommand()
            : base()
        {
        }
    }

}

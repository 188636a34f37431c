using System.Runtime.CompilerServices;
using Agora.ReportDesk.Common;
using System.Windows.Forms;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.Documents.Excel.Publishing
{
    /// <summary>
    /// This is the publishing helper for Excel workbooks.
    /// </summary>
    public class ExcelPortalHelperHandler : ReportDeskPortalHelperHandler
    {
        /// <summary>
        /// Invocation list behind the PortalPropertiesChanged event; its add and remove accessors
        /// are synchronized so handlers can be attached from more than one thread.
        /// </summary>
        private PortalPropertiesChangedHandler _PortalPropertiesChangedHandlers;

        /// <summary>
        /// Initializes a new instance of the <see cref="ExcelPortalHelperHandler"/> class.
        /// </summary>
        public ExcelPortalHelperHandler()
            : base()
        {
        }

        /// <summary>
        /// Gets the portal tree reference URL part.
        /// </summary>
        /// <param name="node">The node.</param>
        /// <param name="index">The index.</param>
        /// <returns></returns>
        public string GetPortalTreeReferenceURLPart( ReportDeskNode node, int index )
        {
            // NodeType is cast to ExcelPublishedSheetTypes, so it has to carry that enum's numeric
            // values for the Workbook test to work.
            ExcelPublishedSheetTypes nodeType = (ExcelPublishedSheetTypes)node.NodeType;
            if( nodeType == ExcelPublishedSheetTypes.Workbook )
            {
                // Index keeps the parameters of several tree nodes apart in one query string, e.g.
                // index 2 and NodeID 15 give "&TreeRootNodeID2=15".
                return "&TreeRootNodeID" + index + "=" + node.NodeID;
            }
            // Any node that is not a workbook is addressed by its Link2ID and Code instead of its
            // NodeID, e.g. index 1 gives "&TreeRMP1=...&TreeCode1=...".
            return "&TreeRMP" + index + "=" + node.Link2ID + "&TreeCode" + index + "=" + node.Code;
        }

        /// <summary>
        /// Gets the portal URL addition.
        /// </summary>
        /// <param name="node">The node.</param>
        /// <returns></returns>
        public string GetPortalURLAddition( ReportDeskNode node )
        {
            ExcelPublishedSheetTypes nodeType = (ExcelPublishedSheetTypes)node.NodeType;
            if( nodeType == ExcelPublishedSheetTypes.Workbook )
            {
                // Same split as the tree part, but with no index, for a single node; values are
                // appended as they are, without URL encoding.
                return "&RootNodeID=" + node.NodeID;
            }
            return "&RMP=" + node.Link2ID + "&Code=" + node.Code;
        }

        /// <summary>
        /// Gets the portal helper title.
        /// </summary>
        /// <returns></returns>
        public string GetPortalHelperTitle()
        {
            return null;
        }

        /// <summary>
        /// Occurs when [portal properties changed].
        /// </summary>
        public event PortalPropertiesChangedHandler PortalPropertiesChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                _PortalPropertiesChangedHandlers += value;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                _PortalPropertiesChangedHandlers -= value;
            }
        }

        /// <summary>
        /// Fires the portal property changed.
        /// </summary>
        public void FirePortalPropertyChanged()
        {
            // Nothing is raised while no handler is attached.
            if( _PortalPropertiesChangedHandlers != null )
            {
                _PortalPropertiesChangedHandlers();
            }
        }

        /// <summary>
        /// Gets a value indicating whether [requires portal helper panel].
        /// </summary>
        /// <returns>True if it is required.</returns>
        public bool GetRequiresPortalHelperPanel()
        {
            return false;
        }

        /// <summary>
        /// Gets the portal helper panel.
        /// </summary>
        /// <returns>The panel.</returns>
        public Panel GetPortalHelperPanel()
        {
            return null;
        }
    }
}

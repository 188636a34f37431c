/*
 * Holds the tree-node data for one report parameter: the parameter, a browser item, a list and new
 * variable text, plus a link to the parent node. StructureContext returns the parent's
 * BrowserItem, or null for a root node.
 */
namespace Torvodex.onVision.Forms.ReportWizard { using Torvodex.Reporting.ObjectModel.onVision;
internal class ReportParameterNodeData
{
    public IReportParameter ReportParameter;
    public object BrowserItem;
    public Torvodex.Olap.ObjectModel.IList List;
    public string NewVariableValue;

    private ReportParameterNodeData parent;

    public ReportParameterNodeData(IReportParameter reportParameter, ReportParameterNodeData parent)
    {
        this.ReportParameter = reportParameter;
        this.parent = parent;
    }

    public object StructureContext
    {
        get
        {
            if (parent != null)
            {
                return this.parent.BrowserItem;
            }
            else
            {
                return null;
            }
        }
    }
}
}

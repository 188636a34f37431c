/*
 * Page code that expands or collapses one tree node and writes the connector's returned markup
 * straight into the response. buildTable reads the request parameters, fills in defaults, takes
 * the connector from the session variables and writes its result. Any exception is replaced by a
 * fixed error text.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

namespace Torvodex.onVision.WebServices{
	public class expandNode : System.Web.UI.Page{
		public expandNode() {}

        /// <summary>
        /// Builds the table.
        /// </summary>
        protected void buildTable()
        {
            // Nothing at all is written when the request has no query string parameters.
            if (Request.QueryString.Count > 0)
            {
                try
                {
                    string caller = Request["caller"];
                    string strShouldExpand = Request["closeTreeNode"];
                    string sListViewName = Request["ListViewName"];
                    string sElementNumber = Request["ElementNumber"];
                    bool b = true;
                    String instanceId = Request["InstanceId"];
                    // A missing, empty or 'undefined' instance id falls back to
                    // DEFAULT_INSTANCE_ID; the comparison with 'undefined' ignores case.
                    if (instanceId == null || instanceId.Length == 0 || String.Compare(instanceId, "undefined", true) == 0)
                    {
                        instanceId = DEFAULT_INSTANCE_ID;
                    }
                    
                    // Only the text 'false', in any case, sets b to false; a missing or other
                    // value keeps it true.
                    if (strShouldExpand != null && 0 == string.Compare(strShouldExpand, "false", true))
                        b = false;

                    TORVODEXSessionVariables mySessionVariables= (TORVODEXSessionVariables)Session["mySessionVariables"];
                    TORVODEXConnector connector = mySessionVariables.CurrentTorvodexConnector;
                    string sReturnString = connector.expandCollapseNode(caller, b, 
                        sListViewName, sElementNumber, instanceId);
                    Response.Write(sReturnString);
                }
                catch (System.Exception)
                {
                    Response.Write("<%-- Error building tree structure. --%>");
                }
            }
        }

        private const String DEFAULT_INSTANCE_ID = "1";

    }
}

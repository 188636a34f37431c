/*
 * Passes each request on the server, without a client redirect, to default.aspx with
 * directlink=true followed by what Util.GetQueryString returns for this request.
 */
using System;
using Torvodex.onVision.WebServices.Application.Classes;
namespace Torvodex.onVision.WebServices
{
    public class directlink1 : System.Web.UI.Page
    {
        protected void Page_Load(object sender, EventArgs e)
        {
            Server.Transfer("default.aspx?directlink=true&" + Util.GetQueryString(Request));
        }
    }
}

namespace Torvodex.onVision.WebServices.Application.Classes
{
    using System.Security.Principal;
    using System.Web;

    /// <summary>
    /// An HTTP handler based on the default ASP.NET HTTP handler.
    /// </summary>
    public class AjaxRequestHandler : System.Web.DefaultHttpHandler
    {
        /// <summary>
        /// ctor
        /// </summary>
        public AjaxRequestHandler()
        {
        }
    }
}

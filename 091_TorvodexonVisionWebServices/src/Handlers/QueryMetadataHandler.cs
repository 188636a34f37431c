/*
 * Serves metadata requests over HTTP. It picks one request handler from the query parameters,
 * initializes and validates it, logs on when the handler needs it, executes it and writes its
 * response. Dispatch is a fixed order of parameter checks, so when several MetaDataRequest
 * parameters are present the first match wins. Any exception, including no match and a logon
 * conflict, is written as a response by ExceptionResponseWriter. IsReusable returns false, so
 * ASP.NET does not reuse an instance across requests.
 */
using System;
using System.Web;
using System.Web.SessionState;
using Torvodex.onVision.WebServices.Services;

namespace Torvodex.onVision.WebServices.Handlers
{
    public class QueryMetaDataHandler : IHttpHandler, IRequiresSessionState
    {
        public bool IsReusable
        {
            get { return false; }
        }

        public void ProcessRequest(HttpContext context)
        {
            try
            {
                var request = GetRequest(context.Request);
                request.Initialize();

                // A request that fails Validate skips logon and Execute but still has its response
                // creator write a reply.
                if (request.Validate())
                {
                    if (request.RequiresLogon)
                        EnsureLogOn(request);

                    request.Execute();
                }

                var responseWriter = request.GetResponseCreator();
                responseWriter.Write();

            }
            catch (Exception ex)
            {
                IMetaDataResponseWriter responseWriter = new ExceptionResponseWriter(ex);
                responseWriter.Write();
            }
        }

        private IMetaDataRequest GetRequest(HttpRequest request)
        {
            var requestHelper = ServiceLocator.Instance.GetService<IRequestHelper>();

            // The order of these checks sets precedence: a request carrying both FilterReports and
            // Logon is treated as FilterReports.
            if (requestHelper.ContainsParam(request, "MetaDataRequest.FilterReports"))
                return new Handlers.FilterReports.RequestHandler();

            if (requestHelper.ContainsParam(request, "MetaDataRequest.Logon"))
                return new Handlers.Logon.RequestHandler();

            if (requestHelper.ContainsParam(request, "MetaDataRequest.Logout"))
                return new Handlers.Logout.RequestHandler();

            if (requestHelper.ContainsParam(request, "MetaDataRequest.RepositoryInfo"))
                return new Handlers.RepositoryInfo.RequestHandler();

            if (requestHelper.ContainsParam(request, "MetaDataRequest.ReportRoot"))
                return new Handlers.ReportRoot.RequestHandler();

            if (requestHelper.ContainsParam(request, "MetaDataRequest.ReportNode"))
                return new Handlers.ReportNode.RequestHandler();

            if (requestHelper.ContainsParam(request, "MetaDataRequest.ReportTree"))
                return new Handlers.ReportTree.RequestHandler();


            // Thrown when no known parameter is present; ProcessRequest turns it into an exception
            // response.
            throw new Exception("No appropriate filter handler found");
        }

        private void EnsureLogOn(IMetaDataRequest request)
        {
            // An existing login is reused only if it targets the same repository, project and
            // report catalog; a different target throws DirectLinkSingleReportCatalogException
            // instead of switching the login.
            var loginService = ServiceLocator.Instance.GetService<ILoginFromService>();

            // If already logged on, inspect if target is identical with last login. If not, throw an exception
            if (loginService.IsLoggedIn && !loginService.HasIdenticalInformation(
                request.Parameters.RepositoryName,
                request.Parameters.ProjectName,
                request.Parameters.ReportCatalogName))
                throw new DirectLinkSingleReportCatalogException();


            // No repository login session: Login into repository
            if (!loginService.IsLoggedIn)
                loginService.Login(request.Parameters.RepositoryName, request.Parameters.ProjectName,
                                   request.Parameters.ReportCatalogName, request.Parameters.Credentials);
        }
    }
}

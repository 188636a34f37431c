/*
 * Answers MetaDataRequest.RepositoryInfo requests without requiring logon, drilling down by what
 * the request names: no repository gives the repository list, a repository alone gives its
 * projects, and a repository plus project gives its report catalogs. Execute picks one branch and
 * stores a matching response writer, which GetResponseCreator hands back.
 */
using System.Web.Script.Serialization;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.CosObjectModel;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers.RepositoryInfo;
using Torvodex.onVision.WebServices.Services;
using Torvodex.onVision.WebServices.Services.Credentials;

namespace Torvodex.onVision.WebServices.Handlers.RepositoryInfo
{
    internal class RequestHandler : RequestHandlerBase
    {
        public const string METADATAREQUEST_PARAM_NAME = "MetaDataRequest.RepositoryInfo";

        private IMetaDataResponseWriter _responseWriter;

        public override string RequestParameterName 
        {
            get { return METADATAREQUEST_PARAM_NAME; }
        }

        protected override RequestDefinitionBase Deserialize()
        {
            var serializer = new JavaScriptSerializer();
            var reuquestJson = GetMetaDataRequest();
            return serializer.Deserialize<RepositoryInfoRequestDefinition>(reuquestJson);
        }

        public override void Execute()
        {
            // Credentials come from the session when present and otherwise are built from the
            // request by the credentials factory; the repository-list branch does not pass them
            // on.
            var cosObjectBuilder = ServiceLocator.Instance.GetService<ISimpleCosObjectBuilder>();
            var credentialsFactory = ServiceLocator.Instance.GetService<ICredentialsFactory>();
            // can be null in case of isAuthenticated == false
            var credentials = TORVODEXSessionVariables.Instance.Credentials ??
                              credentialsFactory.CreateCredentials(RequestDefinition);
            // Branches are checked in order and the first match returns; for example repository
            // set with project and catalog unset goes to the projects branch.
            if (!RequestDefinition.HasRepository)
            {
                // only get list of repositories
                var repositories = cosObjectBuilder.GetRepositories();
                _responseWriter = new RepositoryResponseWriter(repositories);
                return;
            }
            if (RequestDefinition.HasRepository && !RequestDefinition.HasProject && !RequestDefinition.HasReportCatalog)
            {
                // get list of projects
                var projects = cosObjectBuilder.GetProjects(credentials, RequestDefinition.Repository);
                _responseWriter = new ProjectResponseWriter(projects);
                return;
            }
            // When a report catalog is named, with or without a project, no branch matches and
            // _responseWriter stays null.
            if (RequestDefinition.HasRepository && RequestDefinition.HasProject && !RequestDefinition.HasReportCatalog)
            {
                // get list of report catalogs
                var reportCatalogs = cosObjectBuilder.GetReportCatalogs(credentials, RequestDefinition.Repository, RequestDefinition.Project);
                _responseWriter = new ReportCatalogResponseWriter(reportCatalogs);
            }
        }

        /// <summary>
        /// Adds nothing to the base validation.
        /// </summary>
        public override bool Validate()
        {
            return base.Validate();
        }

        public override IMetaDataResponseWriter GetResponseCreator()
        {
            return _responseWriter;
        }

        /// <summary>
        /// False lets this handler run without a session, the case where session credentials are
        /// null and the factory builds them from the request.
        /// </summary>
        public override bool RequiresLogon
        {
            get { return false; }
        }
    }
}

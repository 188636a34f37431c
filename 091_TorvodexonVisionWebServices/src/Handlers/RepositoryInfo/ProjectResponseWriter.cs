/*
 * Writes project information as a metadata response. The project list given to the constructor is
 * kept as is and passed unchanged to WriteResultsToResponse when Write is called, under the
 * 'MetaDataResponse.ProjectInfo' parameter name.
 */
using System.Collections.Generic;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.CosObjectModel;

namespace Torvodex.onVision.WebServices.Handlers.RepositoryInfo
{
    class ProjectResponseWriter : ResponseWriterBase
    {
        public const string METADATARESPONSE_PARAM_NAME = "MetaDataResponse.ProjectInfo";

        List<SimpleProject> _projects;

        public ProjectResponseWriter(List<SimpleProject> projects)
        {
            _projects = projects;
        }


        public override string ResponseParameterName
        {
            get
            {
                return METADATARESPONSE_PARAM_NAME;
            }
        }


        public override void Write()
        {
            base.WriteResultsToResponse(_projects);
        }
    }
}

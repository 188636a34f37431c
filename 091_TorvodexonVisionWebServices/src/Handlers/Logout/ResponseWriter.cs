/*
 * Writes the logout response by passing an empty object to WriteResultsToResponse under the
 * 'MetaDataResponse.LogOut' parameter name, so the reply carries no data.
 */
using System;

namespace Torvodex.onVision.WebServices.Handlers.Logout
{
    class ResponseWriter : ResponseWriterBase
    {
        public const string METADATARESPONSE_PARAM_NAME = "MetaDataResponse.LogOut";

        public ResponseWriter()
        {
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
            Object logoutResponse = new Object();
            WriteResultsToResponse(logoutResponse);
        }
    }
}

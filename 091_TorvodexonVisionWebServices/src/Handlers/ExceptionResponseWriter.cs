/*
 * Reports an exception to the client: Write wraps the stored exception in a
 * ResponseDefinitionException and hands it to the base WriteResultsToResponse, under the
 * "MetaDataResponse.Exception" name that ResponseParameterName returns.
 */
using System;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;

namespace Torvodex.onVision.WebServices.Handlers
{
    public class ExceptionResponseWriter : ResponseWriterBase
    {
        public const string METADATARESPONSE_PARAM_NAME = "MetaDataResponse.Exception";

        Exception _exception;

        public ExceptionResponseWriter(Exception exception)
        {
            _exception = exception;
        }

        public override void Write()
        {
            ResponseDefinitionException e = new ResponseDefinitionException(_exception);
            WriteResultsToResponse(e);
        }

        public override string ResponseParameterName
        {
            get { return METADATARESPONSE_PARAM_NAME; }
        }
    }
}

/*
 * Handles a metadata request that filters reports. The JSON request text is deserialized into a
 * FilterReportsRequestDefinition, Initialize copies its language into the shared Parameters, and
 * Validate rejects invalid definitions. Execute turns the folder and criteria into a ReportFilter,
 * runs a FilterReportsCommand and converts the returned metadata into a Report list.
 * GetResponseCreator hands that list and the Parameters to a ResponseWriter, so the response
 * reflects the last Execute. The handler requires a logged-on user.
 */
using System;
using System.Collections.Generic;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers.FilterReports;
using System.Web.Script.Serialization;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Exceptions;
using Torvodex.onVision.WebServices.Commands;
using Torvodex.onVision.WSDataProvider.Reports;
using Torvodex.onVision.WebServices.Application.Classes;
using Torvodex.onVision.WebServices.Application.Classes.Commands;
using Torvodex.onVision.WebServices.Services;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services;

namespace Torvodex.onVision.WebServices.Handlers.FilterReports
{
    internal class RequestHandler : RequestHandlerBase
    {
        public const string METADATAREQUEST_PARAM_NAME = "MetaDataRequest.FilterReports";
        /// <summary>
        /// Holds the converted reports; it stays empty until Execute succeeds.
        /// </summary>
        List<Report> _results;

        public RequestHandler()
        {
            _results = new List<Report>();
        }

        public override string RequestParameterName
        {
            get
            {
                return METADATAREQUEST_PARAM_NAME;
            }
        }

        /// <summary>
        /// Deserialize request definition
        /// </summary>
        /// <returns></returns>
        protected override RequestDefinitionBase Deserialize()
        {
            JavaScriptSerializer serializer = new JavaScriptSerializer();
            String requestMetaData = GetMetaDataRequest();
            // JavaScriptSerializer maps the JSON property names onto the definition type. The
            // result is returned as the base type and cast back in Initialize and Execute.
            return serializer.Deserialize<FilterReportsRequestDefinition>(requestMetaData);
        }

        /// <summary>
        /// Initialize
        /// </summary>
        public override void Initialize()
        {
            base.Initialize();
            FilterReportsRequestDefinition definition = RequestDefinition as FilterReportsRequestDefinition;
            if (definition.HasCurrentLanguage)
            {
                // The language is stored lower-cased, so 'EN' and 'en' give the same value; when
                // no language is given, Parameters keeps what it already held.
                Parameters.CurrentLanguage = definition.CurrentLanguage.ToLower();
            }
        }

        /// <summary>
        /// Execute
        /// </summary>
        public override void Execute()
        {
            // Resetting first means a failing command leaves an empty list rather than results
            // from an earlier call.
            _results = new List<Report>();
            FilterReportsRequestDefinition definition = RequestDefinition as FilterReportsRequestDefinition;
            ReportMetadatas reportsMetadata;
            FilterReportsCommand command = GetFilterReportCommand(definition);
            CommandStatus result = command.Execute(out reportsMetadata);
            // Any status other than Success becomes a ValidationException carrying the command's
            // error text, so no conversion takes place.
            if (result != CommandStatus.Success)
            {
                throw new ValidationException(command.ErrorDescription);
            }
            // The converter is resolved through the service locator and receives the definition
            // along with the metadata.
            IReportMetaDataConverter converter = ServiceLocator.Instance.GetService<IReportMetaDataConverter>();
            _results = converter.ToFilterReports(definition, reportsMetadata);
        }

        /// <summary>
        /// Validate
        /// </summary>
        /// <returns></returns>
        public override bool Validate()
        {
            // The base result is ignored; this method either throws or returns true.
            base.Validate();
            if (!RequestDefinition.IsValid)
            {
                throw new ValidationException("The request definition is invalid.");
            }
            return true;
        }

        /// <summary>
        /// ResponseCreator
        /// </summary>
        /// <returns></returns>
        public override IMetaDataResponseWriter GetResponseCreator()
        {
            return new ResponseWriter(_results, Parameters);
        }

        /// <summary>
        /// Indicates whether this handler needs the user to logon.
        /// </summary>
        public override
            bool RequiresLogon
        {
            get { return true; }
        }


        private FilterReportsCommand GetFilterReportCommand(FilterReportsRequestDefinition definition)
        {
            // Criteria are joined with the And operator and scoped to the definition's folder
            // unique name.
            ReportFilter reportFilter = new ReportFilter()
            {
                Operator = Operator.And,
                ParentFolderUniqueName = definition.FolderUniqueName
            };
            if (definition.HasCriteria)
            {
                foreach (Variable variable in definition.Criteria)
                {
                    // Only the two criterion types shown add a criterion; a variable of any other
                    // type is passed over. A VariableExistence entry carries just the variable
                    // name, while a VariableValue entry carries the name and the value. Both are
                    // built with CaseSensitive set to false.
                    switch (variable.Type)
                    {
                        case VariableCriterionType.VariableExistence:
                            reportFilter.Criteria.Add(new ReportVariableExistenceCriterion()
                                {
                                    VariableUniqueName = variable.VariableName,
                                    CaseSensitive = false
                                });
                            break;
                        case VariableCriterionType.VariableValue:
                            reportFilter.Criteria.Add(new ReportVariableValueCriterion()
                                {
                                    VariableUniqueName = variable.VariableName,
                                    VariableValue = variable.VariableValue,
                                    CaseSensitive = false
                                });
                            break;
                    }
                }
            }
            return new FilterReportsCommand(reportFilter);
        }

    }
}

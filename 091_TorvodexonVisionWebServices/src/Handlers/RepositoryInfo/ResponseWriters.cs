/*
 * Two response writers that each hold a list built elsewhere and pass it unchanged to
 * WriteResultsToResponse. That method serializes the list with DataContractJsonSerializer under
 * the writer's parameter name, e.g. {"MetaDataResponse.RepositoryInfo":[...]}.
 */
using System.Collections.Generic;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.CosObjectModel;

namespace Torvodex.onVision.WebServices.Handlers.RepositoryInfo
{
	/// <summary>Writes the repositories registered on the web server.</summary>
	class RepositoryResponseWriter : ResponseWriterBase
	{
		public const string METADATARESPONSE_PARAM_NAME = "MetaDataResponse.RepositoryInfo";
		List<SimpleRepository> _repositories;

		public RepositoryResponseWriter(List<SimpleRepository> repositories)
		{
			_repositories = repositories;
		}

		public override string ResponseParameterName
		{
			get { return METADATARESPONSE_PARAM_NAME; }
		}

		public override void Write()
		{
			// The base writes a null list as {} and an empty list as [], so the two cases give
			// different output.
			base.WriteResultsToResponse(_repositories);
		}
	}

	/// <summary>Writes the report catalogs of a project.</summary>
	class ReportCatalogResponseWriter : ResponseWriterBase
	{
		/// <summary>
		/// This key differs from the repository writer's, so the property name alone tells the two
		/// answers apart.
		/// </summary>
		public const string METADATARESPONSE_PARAM_NAME = "MetaDataResponse.ReportCatalogInfo";
		List<SimpleReportCatalog> _reportCatalogs;

		public ReportCatalogResponseWriter(List<SimpleReportCatalog> reportCatalogs)
		{
			_reportCatalogs = reportCatalogs;
		}

		public override string ResponseParameterName
		{
			get { return METADATARESPONSE_PARAM_NAME; }
		}

		public override void Write()
		{
			base.WriteResultsToResponse(_reportCatalogs);
		}
	}
}

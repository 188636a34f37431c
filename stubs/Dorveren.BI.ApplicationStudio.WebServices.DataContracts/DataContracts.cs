// Stand-in for the Application Studio web-services data contracts (Dorveren.BI.ApplicationStudio.WebServices
// .DataContracts, not to be had): the request and response definitions of the onVision web client's metadata
// API (QueryMetadataHandler), as JSON objects. Only the members the web client uses.
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services.Credentials
{
	/// <summary>Who signs on: sign-on provider, user name and password.</summary>
	public interface ICredentials
	{
		Guid ProviderGuid { get; }
		string UserName { get; }
		string Password { get; }
	}
}

namespace Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services
{
	public enum VariableCriterionType { VariableExistence, VariableValue }

	/// <summary>A report variable (name, value) and how it filters.</summary>
	[DataContract]
	public class Variable
	{
		[DataMember] public string VariableName { get; set; }
		[DataMember] public string VariableValue { get; set; }
		[DataMember] public VariableCriterionType Type { get; set; }
	}
}

namespace Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers
{
	/// <summary>
	/// What every metadata request carries: the target repository / project / report catalog and the
	/// sign-on (provider, user, password).
	/// </summary>
	[DataContract]
	public class RequestDefinitionBase
	{
		[DataMember] public string Repository { get; set; }
		[DataMember] public string Project { get; set; }
		[DataMember] public string ReportCatalog { get; set; }
		[DataMember] public string Provider { get; set; }
		[DataMember] public string UserName { get; set; }
		[DataMember] public string Password { get; set; }
		[DataMember] public string Language { get; set; }

		public bool HasRepository { get { return !string.IsNullOrEmpty(Repository); } }
		public bool HasProject { get { return !string.IsNullOrEmpty(Project); } }
		public bool HasReportCatalog { get { return !string.IsNullOrEmpty(ReportCatalog); } }

		/// <summary>A request names at least its repository.</summary>
		public virtual bool IsValid { get { return HasRepository; } }
	}

	/// <summary>The answer to a request that failed: the error's type and message.</summary>
	[DataContract]
	public class ResponseDefinitionException
	{
		public ResponseDefinitionException() { }

		public ResponseDefinitionException(Exception exception)
		{
			ExceptionType = exception.GetType().Name;
			Message = exception.Message;
		}

		[DataMember] public string ExceptionType { get; set; }
		[DataMember] public string Message { get; set; }
	}
}

namespace Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers.ReportNode
{
	/// <summary>A request for one node of the report tree (or the root), optionally with all below it.</summary>
	[DataContract]
	public class ReportNodeRequestDefinition : Handlers.RequestDefinitionBase
	{
		[DataMember] public string ReportId { get; set; }
		[DataMember] public bool Recursive { get; set; }

		public override bool IsValid { get { return base.IsValid && !string.IsNullOrEmpty(ReportId); } }
	}
}

namespace Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers.FilterReports
{
	using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services;

	/// <summary>A request for the reports below a folder that meet variable criteria.</summary>
	[DataContract]
	public class FilterReportsRequestDefinition : Handlers.RequestDefinitionBase
	{
		[DataMember] public string FolderUniqueName { get; set; }
		[DataMember] public string CurrentLanguage { get; set; }
		[DataMember] public List<Variable> Criteria { get; set; }

		public bool HasCurrentLanguage { get { return !string.IsNullOrEmpty(CurrentLanguage); } }
		public bool HasCriteria { get { return Criteria != null && Criteria.Count > 0; } }

		public override bool IsValid { get { return base.IsValid && HasProject && HasReportCatalog; } }
	}

	/// <summary>A report in the answer of a filter request.</summary>
	[DataContract]
	public class FilterReportsResponseDefinition
	{
		[DataMember] public string Id { get; set; }
		[DataMember] public string Name { get; set; }
		[DataMember] public string UniqueName { get; set; }
		[DataMember] public string Description { get; set; }
		[DataMember] public string Url { get; set; }
		[DataMember] public bool Default { get; set; }
	}
}

namespace Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers.RepositoryInfo
{
	/// <summary>A request for the repositories, the projects of a repository or the report catalogs of a project.</summary>
	[DataContract]
	public class RepositoryInfoRequestDefinition : Handlers.RequestDefinitionBase
	{
		public override bool IsValid { get { return true; } }
	}
}

namespace Dorveren.BI.ApplicationStudio.WebServices.DataContracts.CosObjectModel
{
	/// <summary>A repository registered on the web server.</summary>
	[DataContract]
	public class SimpleRepository
	{
		[DataMember] public string Name { get; set; }
	}

	/// <summary>A project of a repository.</summary>
	[DataContract]
	public class SimpleProject
	{
		[DataMember] public string Id { get; set; }
		[DataMember] public string Name { get; set; }
	}

	/// <summary>A report catalog of a project.</summary>
	[DataContract]
	public class SimpleReportCatalog
	{
		[DataMember] public string Id { get; set; }
		[DataMember] public string Name { get; set; }
	}

	/// <summary>A node of the report tree: folder or report, with the children loaded so far.</summary>
	[DataContract]
	public class SimpleReport
	{
		public SimpleReport() { Children = new List<SimpleReport>(); }
		[DataMember] public string Id { get; set; }
		[DataMember] public string Name { get; set; }
		[DataMember] public string Type { get; set; }
		[DataMember] public List<SimpleReport> Children { get; set; }
	}
}

namespace Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Exceptions
{
	/// <summary>A metadata request that does not validate.</summary>
	public class ValidationException : Exception
	{
		public ValidationException(string message) : base(message) { }
	}
}

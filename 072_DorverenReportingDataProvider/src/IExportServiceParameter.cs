using System;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service parameter interface
	public interface IExportServiceParameter
	{
		// retrieves parameter name
		string UniqueName { get; }
		// retrieves parameter display name
		string DisplayName { get; }
		// retrieves parameter description
		string Description { get; }
		// retrieves parameter type
		DataType Type { get; }
		// retrieves flag indicating if parameter is fixed
		bool IsFixed { get; }
		// retrieev flag indicating if parameter is mandatory
		bool IsMandatory { get; }
		// retrieves preconfigured condition
		ParameterCondition Condition { get; }
		// retrieves flag indicating if range value is supported
		bool HasRangeValue { get; }
		// retrieves flag indicating if list value is supported
		bool HasListValue { get; }
		// retrieves flag indicating if shortcut value is supported
		bool HasShortcutValue { get; }
		// retrieves flag indicating if hierarchical lookup values are supported
		bool HasLookups { get; }
		// retrieves parameter value if fixed
		IParameterValue Value { get; }
		// retrieves parmaeter lookup dimension if available
		IDimension LookupDimension { get; }
		// retrieves parmaeter lookup values if available
		ILookupValues LookupValues { get; }
		// retrieves parent parameter
		IExportServiceParameter Parent { get; }
		// retrieves subparameters
		IExportServiceParameters Parameters { get; }
	}
}

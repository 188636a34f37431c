namespace Dorveren.Reporting.DataProvider
{
	//
	// Parameter value interface
	public interface IParameterValue : ITypedValue
	{
		// retrieves parameter
		IExportServiceParameter Parameter { get; }
		// retrieves flag indicating if range parameter
		bool IsRange { get; }
		// retrieves flag indicating if list parameter
		bool IsList { get; }
		// retrieves minimum value if range is specified
		ITypedValue MinimumValue { get; }
		// retrieves maximum value if range is specified
		ITypedValue MaximumValue { get; }
		// retrieves value list if list is specified
		ITypedValues Values { get; }
	}
}

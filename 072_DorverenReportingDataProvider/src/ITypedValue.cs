using System;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Parameter value interface
	public interface ITypedValue
	{
		// retrieves value type
		DataType Type { get; }
		// typed value accessors
		int IntValue { get; }
		/// <summary>
		/// Read the accessor that matches Type; the others are defined by the implementation.
		/// </summary>
		decimal DecimalValue { get; }
		string TextValue { get; }
		bool BooleanValue { get; }
		DateTime DateTimeValue { get; }
		/// <summary>
		/// Used by lookup-typed values and returns a hierarchy node.
		/// </summary>
		IHierarchyNode LookupValue { get; }
		// retrieve string presentation
		string ToString();
	}
}

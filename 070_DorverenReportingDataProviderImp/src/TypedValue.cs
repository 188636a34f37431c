using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// One value of a parameter (a lookup value, a shortcut or a part of a fixed value), typed as its parameter.
	/// </summary>
	internal class TypedValue : ITypedValue
	{
		public TypedValue(ExportServiceParameter _parent, object _value)
		{
			parent = _parent;
			value = _value;
		}

		public virtual DataType Type
		{
			get { return parent.Type; }
		}

		public int IntValue
		{
			get { return Convert.ToInt32(value, CultureInfo.InvariantCulture); }
		}

		public decimal DecimalValue
		{
			get { return Convert.ToDecimal(value, CultureInfo.InvariantCulture); }
		}

		public string TextValue
		{
			get { return value as string ?? Convert.ToString(value, CultureInfo.InvariantCulture); }
		}

		public bool BooleanValue
		{
			get { return Convert.ToBoolean(value, CultureInfo.InvariantCulture); }
		}

		public DateTime DateTimeValue
		{
			get { return Convert.ToDateTime(value, CultureInfo.InvariantCulture); }
		}

		/// <summary>
		/// The node of the parameter's lookup dimension that the value names, or null.
		/// </summary>
		public IHierarchyNode LookupValue
		{
			get
			{
				IDimension dimension = parent.LookupDimension;
				return dimension == null ? null : dimension.FindNode(TextValue);
			}
		}

		public override string ToString()
		{
			return TextValue;
		}

		protected ExportServiceParameter parent;

		protected object value;
	}

	/// <summary>
	/// Value of a fixed parameter: one value, a range of two values or a list.
	/// </summary>
	internal class ParameterValue : TypedValue, IParameterValue
	{
		public ParameterValue(ExportServiceParameter _parent, object[] _values)
			: base(_parent, _values[0])
		{
			values = new TypedValues();
			foreach (object v in _values)
			{
				values.Add(new TypedValue(_parent, v));
			}
		}

		public IExportServiceParameter Parameter
		{
			get { return parent; }
		}

		public bool IsRange
		{
			get { return parent.HasRangeValue && values.Count == 2; }
		}

		public bool IsList
		{
			get { return !IsRange && values.Count > 1; }
		}

		public ITypedValue MinimumValue
		{
			get { return IsRange ? values[0] : null; }
		}

		public ITypedValue MaximumValue
		{
			get { return IsRange ? values[1] : null; }
		}

		public ITypedValues Values
		{
			get { return values; }
		}

		private TypedValues values;
	}

	/// <summary>
	/// List of typed values.
	/// </summary>
	internal class TypedValues : ITypedValues
	{
		public void Add(ITypedValue value)
		{
			values.Add(value);
		}

		public int Count
		{
			get { return values.Count; }
		}

		public ITypedValue this[int index]
		{
			get { return values[index]; }
		}

		public IEnumerator<ITypedValue> GetEnumerator()
		{
			return values.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return values.GetEnumerator();
		}

		private List<ITypedValue> values = new List<ITypedValue>();
	}
}

/*
 * Wraps one export-service parameter's bridge data: its type, flags, fixed value, lookup dimension
 * and lookup values. Sub parameters are held in an ExportServiceParameters collection keyed to
 * this parameter, and Parent gives the parameter above. AcceptsValue decides which value types may
 * be set. The lookup dimension is obtained from the metadata service reached through Root.
 */
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Parameter of an export service; cascading sub parameters hang below their parent parameter.
	/// </summary>
	internal class ExportServiceParameter : ExportServiceObject<MetadataService, ExportService, ESParameterData>, IExportServiceParameter
	{
		public ExportServiceParameter(ExportService _service, ExportServiceParameter _parentParameter, ESParameterData _data)
			: base(_service, _data)
		{
			// Null for a top-level parameter.
			parentParameter = _parentParameter;
		}

		public DataType Type
		{
			get { return EnumConvertor.Convert(data.dataType); }
		}

		public bool IsFixed { get { return data.isFixed; } }

		public bool IsMandatory { get { return data.isMandatory; } }

		public ParameterCondition Condition
		{
			get { return EnumConvertor.Convert(data.condition); }
		}

		public bool HasRangeValue { get { return data.hasRange; } }

		public bool HasListValue { get { return data.hasList; } }

		public bool HasShortcutValue { get { return data.hasShortcut; } }

		public bool HasLookups
		{
			// Lookups exist when a dimension is linked or the value source is anything but
			// Unknown.
			get { return data.dimension != null || data.sourceType != ESParameterData.ValueSource.Unknown; }
		}

		public IParameterValue Value
		{
			get
			{
				// A value exists only for fixed parameters with a non-empty value; otherwise null.
				if (!data.isFixed || data.value == null || data.value.Length == 0)
				{
					return null;
				}
				return new ParameterValue(this, data.value);
			}
		}

		public IDimension LookupDimension
		{
			get
			{
				if (data.dimension == null)
				{
					return null;
				}
				// Obtained through the metadata service's CreateOrGetDimension rather than built
				// here.
				return Root.CreateOrGetDimension(data.dimension);
			}
		}

		public ILookupValues LookupValues
		{
			get
			{
				if (lookupValues == null)
				{
					lookupValues = new LookupValues(this);
				}
				return lookupValues;
			}
		}

		public IExportServiceParameter Parent
		{
			get { return parentParameter; }
		}

		public IExportServiceParameters Parameters
		{
			get
			{
				if (parameters == null)
				{
					// Built from the same service with this parameter as parent parameter, so it
					// holds this parameter's sub parameters.
					parameters = new ExportServiceParameters(parent, this);
				}
				return parameters;
			}
		}

		/// <summary>
		/// Whether a value of the given type may be set: the parameter's own type, text for shortcut parameters,
		/// integers for big integer parameters and node names for lookup parameters.
		/// </summary>
		public bool AcceptsValue(DataType type)
		{
			// Example: an Integer value on a BigInteger parameter is accepted, a Text value on a
			// parameter with shortcuts is accepted, and a List value needs a linked dimension; any
			// other mismatch is refused.
			DataType own = Type;
			if (type == own)
			{
				return true;
			}
			if (type == DataType.Text && HasShortcutValue)
			{
				return true;
			}
			if (type == DataType.Integer && own == DataType.BigInteger)
			{
				return true;
			}
			return type == DataType.List && data.dimension != null;
		}

		private ExportServiceParameter parentParameter;

		private ExportServiceParameters parameters;

		private LookupValues lookupValues;
	}
}

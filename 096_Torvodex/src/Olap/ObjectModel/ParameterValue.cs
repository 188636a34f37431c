/*
 * Presents the current value of an export service parameter, read from the parameter's BIS value,
 * as a single value, a range or a list. Each form can be read in typed form or as a display
 * caption. Derived objects such as the range bounds, the list values and the hierarchy node are
 * created on first read and cached. Later changes to the parameter's BIS value therefore do not
 * replace them.
 */
using System;
using System.Linq;
using System.Text;
using Dorveren.Reporting.DataProvider;
using Torvodex.Reporting.DatabaseObjectModel.Olap;
using AlnoLix.ObjectModel;

namespace Torvodex.Olap.ObjectModel
{
    internal class ParameterValue : IParameterValue, ITypedValue
    {
        /// <summary>
        /// Owning parameter. Every value, type and range or list flag is read through it.
        /// </summary>
        private ExportServiceParameter parent = null;
        /// <summary>
        /// Filled on first read of MinimumValue, like maximum and values for their own properties.
        /// </summary>
        private TypedValue minimum = null;
        private TypedValue maximum = null;
        private TypedValues values = null;
        /// <summary>
        /// Cached hierarchy node. It stays null, and is looked up again, while GetNode finds
        /// nothing.
        /// </summary>
        private MDMHierarchyNode valueNode = null;

        public ParameterValue(ExportServiceParameter _parent)
        {
            parent = _parent;
        }

        public IExportServiceParameter Parameter
        {
            get { return parent; }
        }

        /// <summary>
        /// A range shows the shortcut text or "min - max", for example "1 - 5". A list joins the
        /// item captions with ", ", so A, B, C gives "A, B, C". A single value shows the shortcut
        /// text or a caption chosen by its data type.
        /// </summary>
        public string Caption
        {
            get
            {
                if (IsRange)
                {
                    // With a shortcut value the range is described by the minimum's text alone,
                    // not by both bounds.
                    if (Parameter.HasShortcutValue)
                    {
                        return MinimumValue.TextValue;
                    }
                    else
                    {
                        return MinimumValue.Caption + " - " + MaximumValue.Caption;
                    }
                }
                else if (IsList)
                {
                    StringBuilder s = new StringBuilder();

                    foreach (TypedValue value in Values)
                    {
                        // The separator goes before every item except the first, so an empty list
                        // gives an empty string.
                        if (0 < s.Length)
                        {
                            s.Append(", ");
                        }

                        s.Append(value.Caption);
                    }
                    return s.ToString();
                }
                else
                {
                    if (Parameter.HasShortcutValue)
                    {
                        return TextValue;
                    }
                    else
                    {
                        switch (Type)
                        {
                            case ExportServiceDataType.Decimal:
                                return DecimalValue.ToString();
                            case ExportServiceDataType.Datetime:
                                return DateTimeValue.ToString();
                            case ExportServiceDataType.Boolean:
                                // Booleans use localized resource captions, not True or False.
                                return (BooleanValue == false ? Torvodex.Reporting.OlapObjectModel.Resources.Strings.FalseCaption : Torvodex.Reporting.OlapObjectModel.Resources.Strings.TrueCaption);
                            case ExportServiceDataType.Integer:
                                return IntValue.ToString();
                            case ExportServiceDataType.Text:
                                return TextValue;
                            case ExportServiceDataType.Hierarchy:
                                // A hierarchy value whose node cannot be found falls through to
                                // the empty string.
                                if (null != HierarchyValue)
                                {
                                    return HierarchyValue.DisplayName;
                                }
                                break;
                        }
                        // Reached for a missing hierarchy node and for any data type not handled
                        // above.
                        return String.Empty;
                    }
                }
            }
        }

        /// <summary>
        /// Type, IsRange and IsList come straight from the owning parameter, so they are never
        /// cached.
        /// </summary>
        public ExportServiceDataType Type
        {
            get { return parent.Type; }
        }

        public bool IsRange
        {
            get { return parent.HasRangeValue; }
        }

        public bool IsList
        {
            get { return parent.HasListValue; }
        }

        /// <summary>
        /// The scalar getters read the parameter's BIS value on every call. Only the one that
        /// matches Type is meaningful for Caption.
        /// </summary>
        public int IntValue
        {
            get { return parent.BISValue.IntValue; }
        }

        public decimal DecimalValue
        {
            get { return parent.BISValue.DecimalValue; }
        }

        public string TextValue
        {
            get { return parent.BISValue.TextValue; }
        }

        public bool BooleanValue
        {
            get { return parent.BISValue.BooleanValue; }
        }

        public DateTime DateTimeValue
        {
            get { return parent.BISValue.DateTimeValue; }
        }

        public IMDMHierarchyNode HierarchyValue
        {
            get
            {
                if (null == valueNode)
                {
                    MDMDimension dimension = parent.LookupDimension as MDMDimension;
                    // Resolves the lookup value to a node in the parameter's lookup dimension,
                    // which is expected to be an MDMDimension.
                    valueNode = dimension.GetNode(parent.BISValue.LookupValue);
                }
                return valueNode;
            }
        }

        public ITypedValue MinimumValue
        {
            get
            {
                if (null == minimum)
                {
                    // Wraps the BIS minimum in a TypedValue tied to the same parameter, so its
                    // Caption follows the parameter's data type.
                    minimum = new TypedValue(parent, parent.BISValue.MinimumValue);
                }
                return minimum;
            }
        }

        public ITypedValue MaximumValue
        {
            get
            {
                if (null == maximum)
                {
                    maximum = new TypedValue(parent, parent.BISValue.MaximumValue);
                }
                return maximum;
            }
        }

        public ITypedValues Values
        {
            get
            {
                if (null == values)
                {
                    // Wraps the BIS value collection once. The cached wrapper is returned on later
                    // reads.
                    values = new TypedValues(parent, parent.BISValue.Values);
                }
                return values;
            }
        }

        /// <summary>
        /// Uses the raw BIS value's own text, which can differ from Caption.
        /// </summary>
        public override string ToString()
        {
            return parent.BISValue.ToString();
        }


        public ExportServiceParameter Parent
        {
            get { return parent; }
        }
    }
}

/*
 * Translates between provider objects and bridge objects in both directions. Dates cross as
 * milliseconds since 1970-01-01 and become DateTime through a tick offset fixed in the
 * constructor. Cell and parameter values are normalized by their declared data type. Provider
 * objects are mapped to bridge subclasses by testing their runtime type. Execution options are
 * copied into the provider's option object, and result pages are copied back into ESResultPage.
 * MarshallerEx inherits all of this unchanged.
 */
using System;
using System.Collections.Generic;
using System.Runtime;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Interop
{
    class Marshaller
    {
        /// <summary>
        /// Ticks of 1970-01-01 00:00, that is 621355968000000000.
        /// </summary>
        protected long javaTimeShiftTicks;

        public Marshaller()
        {
            // Built with DateTimeKind.Unspecified, so converted dates carry no zone.
            DateTime javaStart = new DateTime(1970, 1, 1, 0, 0, 0);
            javaTimeShiftTicks = javaStart.Ticks;  // used to convert java milliseconds to to c# ticks
        }

        // Java milliseconds to DateTime and back.
        public DateTime ToDateTime(long javaMilliseconds)
        {
            // 1500 ms gives 1500 × 10000 = 15000000 ticks plus the offset, which is 1970-01-01
            // 00:00:01.5; negative values land before 1970.
            return new DateTime(javaMilliseconds * TimeSpan.TicksPerMillisecond + javaTimeShiftTicks);
        }

        public long ToJavaTime(DateTime value)
        {
            // Integer division drops sub-millisecond ticks, so 00:00:01.0009 gives 1000. Kind is
            // ignored, so Local and Utc values convert alike.
            return (value.Ticks - javaTimeShiftTicks) / TimeSpan.TicksPerMillisecond;
        }

        // A provider value as .NET reads it: dates as DateTime, whole numbers as long.
        public object ToValue(object value, ESObjectData.DataType type)
        {
            if (value == null) return null;
            switch (type)
            {
                case ESObjectData.DataType.Datetime:
                    // Convert.ToInt64 takes boxed numbers and numeric strings and throws on
                    // anything else; the bridge's Call reports that throw.
                    return ToDateTime(Convert.ToInt64(value));
                case ESObjectData.DataType.TinyInteger:
                case ESObjectData.DataType.SmallInteger:
                case ESObjectData.DataType.Integer:
                case ESObjectData.DataType.BigInteger:
                    // A boxed int 5 or short 5 both come back as long 5, so callers see one
                    // integer type.
                    return Convert.ToInt64(value);
                default:
                    return value;
            }
        }

        // A .NET value as the provider takes it.
        public object ToJavaValue(object value)
        {
            // Only a DateTime changes; ToOption applies this to each array element, not to the
            // array.
            if (value is DateTime) return ToJavaTime((DateTime)value);
            return value;
        }

        // Provider object to bridge object; the provider's enums share the bridge's ordinals.
        public ESObjectData ToObject(pmdp.ExportServiceObjectData d)
        {
            if (d == null) return null;
            ESObjectData o;
            // Tested in the order column, parameter, dimension; anything else becomes a plain
            // ESObjectData.
            if (d is pmdp.ExportServiceColumnData)
            {
                pmdp.ExportServiceColumnData c = (pmdp.ExportServiceColumnData)d;
                ESColumnData column = new ESColumnData();
                column.dataType = (ESObjectData.DataType)c.dataType;
                column.sorting = (ESObjectData.SortingOrder)c.sorting;
                o = column;
            }
            else if (d is pmdp.ExportServiceParameterData)
            {
                pmdp.ExportServiceParameterData p = (pmdp.ExportServiceParameterData)d;
                ESParameterData parameter = new ESParameterData();
                parameter.dataType = (ESObjectData.DataType)p.dataType;
                parameter.condition = (ESParameterData.ParameterCondition)p.condition;
                parameter.isFixed = p.isFixed;
                parameter.isMandatory = p.isMandatory;
                parameter.hasRange = p.hasRange;
                parameter.hasList = p.hasList;
                parameter.hasShortcut = p.hasShortcut;
                if (p.value != null)
                {
                    // dataType is set above first, so each value converts by the parameter's own
                    // type.
                    parameter.value = Array.ConvertAll(p.value, v => ToValue(v, parameter.dataType));
                }
                parameter.cascadingParent = p.cascadingParent;
                parameter.sourceType = (ESParameterData.ValueSource)p.valueSource;
                parameter.sourceName = p.sourceName;
                parameter.hierarchy = p.hierarchy;
                o = parameter;
            }
            else if (d is pmdp.DimensionData)
            {
                ESDimensionData dimension = new ESDimensionData();
                dimension.isFlatList = ((pmdp.DimensionData)d).isFlatList;
                o = dimension;
            }
            else
            {
                o = new ESObjectData((ESObjectData.Type)d.type);
            }
            // Set here for every branch, including the subclasses created without a type.
            o.type = (ESObjectData.Type)d.type;
            o.id = d.id;
            o.uniqueName = d.uniqueName;
            o.displayName = d.displayName;
            o.description = d.description;
            o.path = d.path;
            // Only lookup values fill data; every other object keeps it null.
            if (d is pmdp.LookupValueData)
            {
                o.data = ((pmdp.LookupValueData)d).value;
            }
            return o;
        }

        /// <summary>
        /// A null list gives null. Otherwise each item is mapped in order, one entry per item, so
        /// indexes line up with the input.
        /// </summary>
        public ESObjectDataCollection ToCollection<T>(List<T> items) where T : pmdp.ExportServiceObjectData
        {
            if (items == null) return null;
            ESObjectDataCollection result = new ESObjectDataCollection();
            foreach (T item in items)
            {
                result.Add(ToObject(item));
            }
            return result;
        }

        public pmdp.ExportServiceExecutionOption ToOption(ESExecutionOption options)
        {
            pmdp.ExportServiceExecutionOption o = new pmdp.ExportServiceExecutionOption();
            // Null options still yield an empty provider option rather than null.
            if (options == null) return o;
            if (options.outputColumns != null) o.outputColumns.AddRange(options.outputColumns);
            if (options.sortingColumns != null)
            {
                foreach (SortColumn column in options.sortingColumns)
                {
                    // Each sort order is cast by number, so None, Ascending and Descending keep 0,
                    // 1 and 2.
                    o.sorting.Add(new KeyValuePair<string, pmdp.ExportServiceObjectData_SortingOrder>(column.Column, (pmdp.ExportServiceObjectData_SortingOrder)column.Order));
                }
            }
            if (options.parameters != null)
            {
                foreach (KeyValuePair<string, object> parameter in options.parameters)
                {
                    // a single value, or an array holding a range or a list
                    object[] values = parameter.Value as object[] ?? new object[] { parameter.Value };
                    // Each element goes through ToJavaValue, so DateTime bounds of a range become
                    // milliseconds.
                    o.parameters[parameter.Key] = Array.ConvertAll(values, ToJavaValue);
                }
            }
            o.rowLimit = options.rowLimit;
            return o;
        }

        public ESResultPage ToPage(pmdp.ExportServiceResultPage page)
        {
            if (page == null) return null;
            ESResultPage result = new ESResultPage();
            result.errors = new List<string>(page.errors);
            // Column types are cast by number; each cell below is converted by the type at its own
            // column index.
            result.columnTypes = page.columnTypes.ConvertAll(t => (ESObjectData.DataType)t);
            result.data = new List<List<object>>();
            foreach (List<object> row in page.rows)
            {
                List<object> values = new List<object>();
                // A row longer than columnTypes throws ArgumentOutOfRangeException, which the
                // bridge's Call turns into a null page.
                for (int i = 0; i < row.Count; ++i)
                {
                    values.Add(ToValue(row[i], result.columnTypes[i]));
                }
                result.data.Add(values);
            }
            result.executedServiceHandle = page.handle;
            result.count = page.pageCount;
            result.rowCount = page.rowCount;
            return result;
        }
    }

    /// <summary>
    /// Adds nothing to Marshaller; the V120 bridge holds one of these, and the V112 bridge holds
    /// the base class.
    /// </summary>
    class MarshallerEx : Marshaller
    {
        public MarshallerEx() : base()
        {
        }
    }
}

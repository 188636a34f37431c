// Stand-in for the Java "PMDP" provider's data classes (pmdp.ExportServiceObjectData and its kinds, the
// execution option and the result page) that the native bridge reads through its JNI proxies.
using System.Collections.Generic;

namespace pmdp
{
    public enum ExportServiceObjectData_Type { UNKNOWN, GROUP, SERVICE, PARAMETER, COLUMN, DIMENSION, HIERARCHY, NODE }

    public enum ExportServiceObjectData_DataType { UNKNOWN, DECIMAL, DATETIME, BINARY, BOOLEAN, TINYINT, SMALLINT, INTEGER, BIGINT, TEXT, HIERARCHY }

    public enum ExportServiceObjectData_SortingOrder { NONE, ASCENDING, DESCENDING }

    public enum ExportServiceParameterData_Condition
    {
        UNDEFINED, EQUAL, NOT_EQUAL, GREATER, LESS, GREATER_OR_EQUAL, LESS_OR_EQUAL, BETWEEN, NOT_BETWEEN,
        STARTS_WITH, NOT_STARTS_WITH, CONTAINS, NOT_CONTAINS, ENDS_WITH, NOT_ENDS_WITH, LIKE, NOT_LIKE, IN, NOT_IN, IS_NULL
    }

    public enum ExportServiceParameterData_ValueSource { NONE, EXPORT_SERVICE, SHORTCUT_RESOLVER }

    // Any browsable object: group, service, parameter, column, dimension, hierarchy or node.
    public class ExportServiceObjectData
    {
        public ExportServiceObjectData_Type type;
        public long id;
        public string uniqueName;
        public string displayName;
        public string description;
        // Group path of the object: Group/Subgroup[/Service].
        public string path;
    }

    public class ExportServiceColumnData : ExportServiceObjectData
    {
        public ExportServiceObjectData_DataType dataType;
        public ExportServiceObjectData_SortingOrder sorting;
    }

    public class ExportServiceParameterData : ExportServiceObjectData
    {
        public ExportServiceObjectData_DataType dataType;
        public ExportServiceParameterData_Condition condition;
        // Column whose values the parameter filters.
        public string column;
        public bool isFixed;
        public bool isMandatory;
        public bool hasRange;
        public bool hasList;
        public bool hasShortcut;
        // Value of a fixed parameter (as typed values).
        public object[] value;
        public string cascadingParent;
        public ExportServiceParameterData_ValueSource valueSource;
        public string sourceName;
        // Lookup dimension and hierarchy (unique names) or null.
        public string dimension;
        public string hierarchy;
    }

    // One lookup value of a parameter: a shortcut (uniqueName, description) or a value of the report.
    public class LookupValueData : ExportServiceObjectData
    {
        public object value;
    }

    public class DimensionData : ExportServiceObjectData
    {
        public bool isFlatList;
    }

    // Execution option: output columns, sorting, parameter values (one value, a range of two or a list) and row limit.
    // Dates travel as Java milliseconds (long), as java.util.Date does.
    public class ExportServiceExecutionOption
    {
        public List<string> outputColumns = new List<string>();
        public List<KeyValuePair<string, ExportServiceObjectData_SortingOrder>> sorting = new List<KeyValuePair<string, ExportServiceObjectData_SortingOrder>>();
        public Dictionary<string, object[]> parameters = new Dictionary<string, object[]>();
        public int rowLimit;
    }

    public class ExportServiceResultPage
    {
        public List<string> errors = new List<string>();
        public List<ExportServiceObjectData_DataType> columnTypes = new List<ExportServiceObjectData_DataType>();
        public List<List<object>> rows = new List<List<object>>();
        public int handle = -1;
        public long pageCount;
        public long rowCount;
    }
}

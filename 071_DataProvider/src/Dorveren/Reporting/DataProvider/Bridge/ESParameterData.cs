namespace Dorveren.Reporting.DataProvider.Bridge
{
    /// <summary>
    /// Export service parameter: its type, condition, value kinds, fixed value and lookup source.
    /// </summary>
    public class ESParameterData : ESObjectData
    {
        public enum ParameterCondition
        {
            Undefined,
            Equal,
            NotEqual,
            Greater,
            Less,
            GreaterOrEqual,
            LessOrEqual,
            Between,
            NotBetween,
            StartsWith,
            NotStartsWith,
            Contains,
            NotContains,
            EndsWith,
            NotEndsWith,
            Like,
            NotLike,
            In,
            NotIn,
            IsNull
        }

        public enum ValueSource
        {
            Unknown,
            ExportService,
            ShortcutResolver
        }

        public ESObjectData.DataType dataType;
        public ParameterCondition condition;
        public bool isFixed;
        public bool isMandatory;
        public bool hasRange;
        public bool hasList;
        public bool hasShortcut;
        // Value of a fixed parameter: one value, a range of two or a list.
        public object[] value;
        public string cascadingParent;
        public ValueSource sourceType;
        public string sourceName;
        // Lookup dimension and hierarchy, or null.
        public ESDimensionData dimension;
        public string hierarchy;

        public ESParameterData() : base(ESObjectData.Type.Parameter) { }
    }

    /// <summary>
    /// Dimension of parameter lookups.
    /// </summary>
    public class ESDimensionData : ESObjectData
    {
        public bool isFlatList;

        public ESDimensionData() : base(ESObjectData.Type.Dimension) { }
    }
}

/*
 * Object model of an OLAP view that round-trips through XmlSerializer. A View holds a
 * ViewDefinition with the cube name, the axes of drilled lists, the slicers with their selected
 * member unique names, and the cell formatting: exception ranges, presentation, ranking and
 * formatting. The constructors create every nested object and list, so a new view has all its
 * parts present. The untyped ArrayLists get their element types only from XmlArrayItem attributes.
 * Members marked XmlIgnore (NamedSetName, ColorType) are not written and are lost on a round trip.
 */
using System;
using System.Collections;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using Torvodex.List.Executor.ListObjectModel;

namespace Torvodex.Reporting.ViewExecutor.ViewObjectModel
{
    /// <summary>
    /// Enum properties marked XmlAttribute are written by member name.
    /// </summary>
    public enum AxisType
    {
        Columns,
        Rows
    }

    /// <summary>What the cells of the view show: the values, or shares / an index of them.</summary>
    public enum ResultType
    {
        NoSums,
        PercentOfRows,
        PercentOfColumns,
        PercentOfTable,
        IndexOfExpectedValues
    }

    public enum RankingType
    {
        NoRanking,
        TopNOfRows,
        TopNOfColumns,
        TopNOfTable,
        LastNOfRows,
        LastNOfColumns,
        LastNOfTable
    }

    /// <summary>Whether exception-range bounds are absolute values or percentages.</summary>
    public enum BoundaryType
    {
        Absolute,
        Percent
    }

    public enum FormattingType
    {
        UseProviderFormatting,
        UseClientFormatting
    }

    public enum ColorType
    {
        Constant,
        Gradient
    }

    public enum ComparisonOperator
    {
        Undefined,
        Equal,
        Unequal,
        GreaterThan,
        GreaterOrEqual,
        LessThan,
        LessOrEqual,
        Between,
        NotBetween
    }

    /// <summary>An RGB colour of the view's formatting.</summary>
    public class Color
    {
        /// <summary>
        /// XmlSerializer needs this parameterless constructor to create colours when reading.
        /// </summary>
        public Color()
        {
        }

        public Color(int red, int green, int blue)
        {
            Red = red;
            Green = green;
            Blue = blue;
        }

        [XmlAttribute] public int Red { get; set; }
        [XmlAttribute] public int Green { get; set; }
        [XmlAttribute] public int Blue { get; set; }

        public static bool operator ==(Color a, Color b)
        {
            if (ReferenceEquals(a, b)) return true;
            // The casts to object keep the null checks from calling this operator again.
            if ((object)a == null || (object)b == null) return false;
            return a.Red == b.Red && a.Green == b.Green && a.Blue == b.Blue;
        }

        public static bool operator !=(Color a, Color b)
        {
            return !(a == b);
        }

        public override bool Equals(object obj)
        {
            // obj as Color gives null for anything that is not a Color, and this is never null
            // here, so such objects compare unequal.
            return this == obj as Color;
        }

        public override int GetHashCode()
        {
            // Packs the channels into one int; for example Color(1, 2, 3) gives (1 << 16) | (2 <<
            // 8) | 3 = 66051. Values above 255 overlap the bits of other channels, but equal
            // colours still get equal hashes.
            return (Red << 16) | (Green << 8) | Blue;
        }
    }

    /// <summary>Zero and null suppression of an axis.</summary>
    public class AxisFilter
    {
        [XmlAttribute] public bool NullSuppression { get; set; }
        [XmlAttribute] public bool ZeroSuppression { get; set; }
    }

    /// <summary>Subtotal functions shown for a list.</summary>
    public class SubTotals
    {
        [XmlAttribute] public bool Enable { get; set; }
        [XmlAttribute] public bool Sum { get; set; }
        [XmlAttribute] public bool Avg { get; set; }
        [XmlAttribute] public bool Count { get; set; }
        [XmlAttribute] public bool Max { get; set; }
        [XmlAttribute] public bool Min { get; set; }
        [XmlAttribute] public bool Stddev { get; set; }
        [XmlAttribute] public bool Variance { get; set; }
    }

    /// <summary>A list placed on an axis; NamedSetName is the set it becomes in the query.</summary>
    public class DrilledList
    {
        public DrilledList()
        {
            SubTotals = new SubTotals();
        }

        public ServerListModel ServerList { get; set; }
        public SubTotals SubTotals { get; set; }

        [XmlIgnore]
        public string NamedSetName { get; set; }
    }

    public class Axis
    {
        public Axis()
        {
            AxisFilter = new AxisFilter();
            // Items must be DrilledList, the only item type that the XmlArrayItem attribute below
            // declares.
            DrilledLists = new ArrayList();
        }

        [XmlAttribute] public AxisType AxisType { get; set; }
        public AxisFilter AxisFilter { get; set; }

        [XmlArrayItem(typeof(DrilledList))]
        public ArrayList DrilledLists { get; set; }
    }

    /// <summary>A slicer hierarchy: the members the view is restricted to.</summary>
    public class Slicer
    {
        public Slicer()
        {
            SelectedMembers = new ArrayList();
        }

        public ServerListModel ServerList { get; set; }

        /// <summary>
        /// Each member is written as a MemberUName element holding a string.
        /// </summary>
        [XmlArrayItem("MemberUName", typeof(string))]
        public ArrayList SelectedMembers { get; set; }
    }

    /// <summary>Cells of a measure whose value meets a condition get colours (constant or a gradient).</summary>
    public class ExceptionRange
    {
        [XmlAttribute] public string Measure { get; set; }
        [XmlAttribute] public ComparisonOperator Condition { get; set; }
        [XmlAttribute] public BoundaryType ValueType { get; set; }
        [XmlAttribute] public double LBound { get; set; }
        [XmlAttribute] public double UBound { get; set; }
        public Color FColorBegin { get; set; }
        public Color FColorEnd { get; set; }
        public Color BColorBegin { get; set; }
        public Color BColorEnd { get; set; }

        [XmlIgnore]
        public ColorType ColorType { get; set; }
    }

    public class ExceptionRanges
    {
        public ExceptionRanges()
        {
            ExceptionRange = new ArrayList();
        }

        [XmlAttribute] public bool Enable { get; set; }

        /// <summary>
        /// The list property is itself named ExceptionRange and holds ExceptionRange items.
        /// </summary>
        [XmlArrayItem(typeof(ExceptionRange))]
        public ArrayList ExceptionRange { get; set; }
    }

    public class Presentation
    {
        [XmlAttribute] public ResultType ResultType { get; set; }
        [XmlAttribute] public bool Transposed { get; set; }
        [XmlAttribute] public bool VisualTotals { get; set; }
        public Color FColorSubTotals { get; set; }
        public Color BColorSubTotals { get; set; }
    }

    public class Ranking
    {
        [XmlAttribute] public RankingType Type { get; set; }
        [XmlAttribute] public int Count { get; set; }
        public Color FColorRankedValues { get; set; }
        public Color BColorRankedValues { get; set; }
    }

    public class Formatting
    {
        [XmlAttribute] public FormattingType Type { get; set; }
    }

    /// <summary>Everything the view shows: cube, the two axes, slicers and the cell formatting.</summary>
    public class ViewDefinition
    {
        public ViewDefinition()
        {
            Axes = new ArrayList();
            Slicers = new ArrayList();
            ExceptionRanges = new ExceptionRanges();
            Presentation = new Presentation();
            Ranking = new Ranking();
            Formatting = new Formatting();
        }

        public string CubeUName { get; set; }

        [XmlArrayItem(typeof(Axis))]
        public ArrayList Axes { get; set; }

        [XmlArrayItem(typeof(Slicer))]
        public ArrayList Slicers { get; set; }

        public ExceptionRanges ExceptionRanges { get; set; }
        public Presentation Presentation { get; set; }
        public Ranking Ranking { get; set; }
        public Formatting Formatting { get; set; }
    }

    /// <summary>An OLAP view, stored as XML.</summary>
    [XmlRoot("View")]
    public class View
    {
        public View()
        {
            ViewDefinition = new ViewDefinition();
        }

        public ViewDefinition ViewDefinition { get; set; }

        public string Serialize()
        {
            // StringWriter reports UTF-16, so the XML declaration names utf-16 whatever the caller
            // later stores the string as.
            var writer = new StringWriter();
            new XmlSerializer(typeof(View)).Serialize(writer, this);
            return writer.ToString();
        }

        public static View Deserialize(string xml)
        {
            using (var reader = new XmlTextReader(new StringReader(xml)))
            {
                // With no resolver, the reader does not fetch external DTDs or entities while
                // reading.
                reader.XmlResolver = null;
                return (View)new XmlSerializer(typeof(View)).Deserialize(reader);
            }
        }
    }
}

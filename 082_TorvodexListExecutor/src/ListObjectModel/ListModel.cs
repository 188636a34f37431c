using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Torvodex.List.Executor.ListObjectModel
{
    /// <summary>
    /// Base of every list definition: the format version, written as an attribute, and the XML text
    /// of the definition.
    /// </summary>
    public abstract class ListModel
    {
        private string version;

        [XmlAttribute("Version")]
        public string Version
        {
            get { return version; }
            set { version = value; }
        }

        public abstract string Serialize();
    }

    /// <summary>How the text of a list value is to be read.</summary>
    public enum ValueType
    {
        Text,
        Expression,
        Formula,
        Property
    }

    /// <summary>A list value: its text and how that text is to be read.</summary>
    public class TypedString
    {
        private string value = "";
        private ValueType type = ValueType.Text;

        public TypedString()
        {
        }

        public TypedString(string value)
        {
            this.value = value;
        }

        public TypedString(string value, ValueType type)
        {
            this.value = value;
            this.type = type;
        }

        [XmlText]
        public string Value
        {
            get { return value; }
            set { this.value = value; }
        }

        [XmlAttribute("Type")]
        public ValueType Type
        {
            get { return type; }
            set { type = value; }
        }

        /// <summary>The caption shown for the value (a member's or level's caption).</summary>
        [XmlIgnore]
        public string Caption { get; set; }

        public static implicit operator string(TypedString typedString)
        {
            return typedString == null ? null : typedString.Value;
        }

        public override string ToString()
        {
            return value;
        }
    }

    /// <summary>What kind of object a list property names.</summary>
    public enum ListPropertyValueType
    {
        Text,
        Hierarchy
    }

    /// <summary>Marks a list model property with the kind of object its value names.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public sealed class ListPropertyAttribute : Attribute
    {
        private readonly ListPropertyValueType valueType;

        public ListPropertyAttribute(ListPropertyValueType valueType)
        {
            this.valueType = valueType;
        }

        public ListPropertyValueType ValueType
        {
            get { return valueType; }
        }
    }

    /// <summary>Member selection of a list (written as the StructureSelection element).</summary>
    public class StructureSelection
    {
        private List<string> members = new List<string>();

        /// <summary>Unique names of the chosen members; none chosen means all members of the hierarchy.</summary>
        [XmlElement("MemberUName")]
        public List<string> Members
        {
            get { return members; }
            set { members = value; }
        }

        /// <summary>The selection steps a member-selection dialog builds (members, levels, ranges…).</summary>
        [XmlIgnore]
        public GenericList<Selection> Selections { get; set; }

        /// <summary>A copy with its own member and selection lists.</summary>
        public StructureSelection Clone()
        {
            StructureSelection copy = new StructureSelection();
            copy.members = new List<string>(members);
            if (Selections != null)
            {
                copy.Selections = new GenericList<Selection>();
                copy.Selections.AddRange(Selections);
            }
            return copy;
        }
    }

    /// <summary>Filters of a list (written as the Filters element): value filters are conditions on cell values.</summary>
    public class ComplexFilter
    {
        private List<string> valueFilters = new List<string>();

        [XmlElement("ValueFilter")]
        public List<string> ValueFilters
        {
            get { return valueFilters; }
            set { valueFilters = value; }
        }

        /// <summary>A value filter needs the cells of the query, so the list can only be evaluated with it.</summary>
        public bool ContainsValueFilter()
        {
            return valueFilters != null && valueFilters.Count > 0;
        }
    }

    /// <summary>Sorting of a list (written as the Sorting element): by name, or by the values of a measure.</summary>
    public class Sorting
    {
        [XmlAttribute("Measure")]
        public string Measure { get; set; }

        [XmlAttribute("Descending")]
        public bool Descending { get; set; }

        public bool ContainsValueSort()
        {
            return !string.IsNullOrEmpty(Measure);
        }
    }

    /// <summary>The member selection of a server list with its filters and sorting.</summary>
    public class SimpleSet
    {
        [XmlElement("StructureSelection")]
        public StructureSelection StructureSelection { get; set; }

        [XmlElement("Filters")]
        public ComplexFilter ComplexFilter { get; set; }

        [XmlElement("Sorting")]
        public Sorting Sorting { get; set; }
    }

    /// <summary>A list read from an OLAP server: the database alias and the hierarchy it lists.</summary>
    [XmlRoot("ServerList")]
    public class ServerListModel : CustomListModel
    {
        private TypedString alias = null;
        private TypedString hierarchyUName = null;
        private TypedString dimensionUName = null;
        private SimpleSet simpleSet = null;

        public ServerListModel()
        {
            this.Version = "1";
        }

        [XmlElement("CubeUName")]
        public TypedString CubeUName { get; set; }

        [XmlElement("Alias")]
        public TypedString Alias
        {
            get { return alias; }
            set { alias = value; }
        }

        [ListProperty(ListPropertyValueType.Hierarchy)]
        [XmlElement("HierarchyUName")]
        public TypedString HierarchyUName
        {
            get { return hierarchyUName; }
            set { hierarchyUName = value; }
        }

        [XmlElement("DimensionUName")]
        public TypedString DimensionUName
        {
            get { return dimensionUName; }
            set { dimensionUName = value; }
        }

        [XmlElement("SimpleSet")]
        public SimpleSet SimpleSet
        {
            get { return simpleSet; }
            set { simpleSet = value; }
        }

        public override string Serialize()
        {
            var writer = new System.IO.StringWriter();
            new XmlSerializer(typeof(ServerListModel)).Serialize(writer, this);
            return writer.ToString();
        }
    }
}

namespace Torvodex.List.Executor.ListObjectModel
{
    /// <summary>A list read through a DataLink (relational query) alias.</summary>
    public class DataLinkListModel : CustomListModel
    {
        public TypedString Alias { get; set; }

        /// <summary>Whether the row number serves as the member index (else the first column does).</summary>
        [XmlAttribute("RowNumberAsIndex")]
        public bool RowNumberAsIndex { get; set; }

        public override string Serialize()
        {
            return Alias == null ? string.Empty : Alias.Value;
        }
    }

    /// <summary>A list read from a BIS export service of an alias.</summary>
    public class BISListModel : CustomListModel
    {
        public TypedString Alias { get; set; }

        public override string Serialize()
        {
            return Alias == null ? string.Empty : Alias.Value;
        }
    }

    /// <summary>A list read from the rows of a report's result table.</summary>
    [XmlRoot("RelationalList")]
    public class RelationalListModel : CustomListModel
    {
        public RelationalListModel()
        {
            this.Version = "1";
        }

        /// <summary>Whether the line number serves as the member index (else the first column does).</summary>
        [XmlAttribute("LineNumberAsIndex")]
        public bool LineNumberAsIndex { get; set; }

        public override string Serialize()
        {
            var writer = new System.IO.StringWriter();
            new XmlSerializer(typeof(RelationalListModel)).Serialize(writer, this);
            return writer.ToString();
        }
    }
}

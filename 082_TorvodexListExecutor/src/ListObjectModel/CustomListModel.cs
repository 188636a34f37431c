/*
 * Defines list models that can be turned into XML and back: an abstract base that holds structure
 * selection, filter and sorting elements, and a string-list model that adds a hierarchy unique
 * name. The string-list model writes itself to XML text with XmlSerializer and reads itself back
 * the same way. Serialize and the internal Deserialize wrap any failure in an
 * InvalidOperationException that keeps the original as its inner exception.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using Torvodex.Common.Tools;

using Torvodex.List.Executor.ListObjectModel;

namespace Torvodex.List.Executor.ListObjectModel
{
    /// <summary>
    /// Abstract, so it only appears in XML through a subclass; its three elements stay null until
    /// set, and XmlSerializer leaves null elements out of the output.
    /// </summary>
    [XmlRoot("CustomList")]
    public abstract class CustomListModel : ListModel
    {
        private StructureSelection structureSelection = null;
        private ComplexFilter complexFilter = null;
        private Sorting sorting = null;

        [XmlElement("StructureSelection")]
        public StructureSelection StructureSelection 
        {
            get { return structureSelection; }
            set { structureSelection = value; }
        }
        
        [XmlElement("Filters")]
        public ComplexFilter ComplexFilter 
        {
            get { return complexFilter; }
            set { complexFilter = value; }
        }
        
        [XmlElement("Sorting")]
        public Sorting Sorting 
        {
            get { return sorting; }
            set { sorting = value; }
        }        
    }

    [XmlRoot("StringList")]
    public class StringListModel : CustomListModel
    {
        private TypedString hierarchyUName = null;
        
        public StringListModel()
        {
            // XmlSerializer also calls this parameterless constructor before reading, so Version
            // starts as "1" and changes only if the read data assigns it.
            this.Version = "1";
        }

        [ListProperty(ListPropertyValueType.Hierarchy)]
        [XmlElement("HierarchyUName")]        
        public TypedString HierarchyUName 
        {
            get { return hierarchyUName; }
            set { hierarchyUName = value; }
        }

        public override string Serialize()
        {
            // The XML text is read from the writer only after Serialize succeeds, since any
            // failure is rethrown first.
            TextWriter writer = new StringWriter();
            try
            {
                XmlSerializer serializer =
                    new XmlSerializer(typeof(StringListModel));
                serializer.Serialize(writer, this);
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException("String list serialization failed.", ex);
            }
            return writer.ToString();
        }

        internal static StringListModel Deserialize(XmlTextReader reader)
        {
            StringListModel custListModel = null;
            try
            {
                if (reader != null)
                {
                    // With no resolver, the reader does not fetch external DTDs or entities while
                    // parsing; a null reader is passed on as it is.
                    reader.XmlResolver = null;
                }
                XmlSerializer serializer =
                    new XmlSerializer(typeof(StringListModel));
                // The as cast gives null instead of throwing if the result is not a
                // StringListModel.
                custListModel =
                    serializer.Deserialize(reader) as StringListModel;
            }
            catch (Exception ex)
            {
                throw new InvalidOperationException("Stirng list deserialization failed.", ex);
            }
            return custListModel;
        }
    }
}

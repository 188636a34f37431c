/*
 * Base for data-contract types that turn themselves into XML text and back, with Clone built from
 * one round trip. The serializer is created on first use and cached. Its resolver therefore gets
 * whatever assembly the constructor last stored at that moment, and later constructor calls do not
 * change it.
 */
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using System.Xml;

namespace Torvodex.Reporting.Common.ContractHelpers
{
    [DataContract]
    public class DataSerializable<TSerializeType> where TSerializeType : class
    {
        /// <summary>
        /// Static fields in a generic class are separate for each TSerializeType, so each closed
        /// type keeps its own assembly and serializer.
        /// </summary>
        static Assembly _assembly = null;
        protected DataSerializable(Assembly assembly)
        {
            _assembly = assembly;
        }

        static DataContractSerializer _serializer = null;
        private static DataContractSerializer GetSerializer()
        {
            if (_serializer == null)
            {
                // Maximum Items for Dictionary has be increased, as the xml of dashboard cube query
                // containing many dimensions and measures so the default dictionary count of 1024 gets
                // exceeded, which makes the model unusable.
                _serializer = new DataContractSerializer(typeof(TSerializeType), null, int.MaxValue, false, true, null,
                                                         new SharedContractResolver(_assembly));
            }
            return _serializer;
        }

        public static TSerializeType Deserialize(string definition)
        {
            XmlTextReader reader = new XmlTextReader(new StringReader(definition));
            // With no resolver the reader does not fetch external entities or DTDs.
            reader.XmlResolver = null;
            DataContractSerializer serializer = GetSerializer();
            // Passing false means the root element name is not checked against the contract name.
            TSerializeType deserialized = serializer.ReadObject(reader, false) as TSerializeType;
            reader.Close();
            return deserialized;
        }

        public virtual string Serialize()
        {
            StringWriter writer = new StringWriter();
            XmlTextWriter xmlWriter = new XmlTextWriter(writer);
            DataContractSerializer serializer = GetSerializer();
            serializer.WriteObject(xmlWriter, this as TSerializeType);
            xmlWriter.Close();
            return writer.ToString();
        }

        public virtual TSerializeType Clone()
        {
            // The copy holds only what the data contract serializes, and it goes through the same
            // cached serializer.
            return Deserialize(Serialize());
        }
    }
}

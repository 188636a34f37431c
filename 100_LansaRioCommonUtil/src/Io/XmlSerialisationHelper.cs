using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Io
{
    /// <summary>
    /// Provides support for serialising and de-serialising .Net objects. Utility
    /// methods are provided for directly reading and writing an object or they
    /// can be used when implementing custom serialisation.
    /// </summary>
    [CLSCompliant(false)]
    public class XmlSerialisationHelper
    {
        #region Constants

        private static readonly string DICTIONARY_DATA_STORE_SLOT_NAME = "XmlSerialisationHelper.Dictionary";
        private static readonly string REPOSITORY_ELEMENT_ID_ATTRIBUTE_NAME = "id";
        private const string URN_LANSARIO_TYPES = "urn:types-lansario-com";

        #endregion

        private XmlSerialisationHelper() { }        

        #region Reference handling methods

        /// <summary>
        /// Writes an attribute representing an object reference.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="id">The id.</param>
        public static void WriteReferenceAttribute(XmlWriter writer, object id)
        {
            WriteAttribute(writer, "ref", id);
        }

        /// <summary>
        /// Tests if the current element is actually a reference to an already-deserialised
        /// object.
        /// </summary>
        /// <param name="reader">The reader.</param>
        public static bool IsReference(XmlReader reader)
        {
            return reader.GetAttribute("ref") != null;
        }

        /// <summary>
        /// Retrieves an already deserialised object given its reference id.
        /// </summary>
        /// <param name="reader">The reader.</param>
        public static object GetObjectFromReference(XmlReader reader)
        {
            if (!IsReference(reader))
            {
                throw new NotAReferenceException(reader.Name);
            }
            string id = "";
            try
            {
                id = ReadAttribute(reader, "ref");
                object result = GetThreadLocalDictionary()[id];
                if (result == null)
                {
                    throw new UnresolvableReferenceException(id);
                }
                return result;
            }
            catch (Exception e)
            {
                throw new UnresolvableReferenceException(e, id);
            }
        }

        /// <summary>
        /// Registers a just-deserialised object in the already-deserialised object
        /// dictionary.
        /// </summary>
        /// <param name="id">The id.</param>
        /// <param name="obj">The obj.</param>
        /// <exception cref="DuplicateObjectException">thrown if this id is already in the dictionary.</exception>
        public static void RegisterObject(object id, object obj)
        {
            NullArgumentException.Check("id", id);
            RegisterObject(id.ToString(), obj);
        }

        /// <summary>
        /// Registers a just-deserialized object in the already-deserialized object
        /// dictionary.
        /// </summary>
        /// <param name="id">The id.</param>
        /// <param name="obj">The obj.</param>
        /// <exception cref="DuplicateObjectException">thrown if this id is already in the dictionary.</exception>
        public static void RegisterObject(string id, object obj)
        {
            NullArgumentException.Check("id", id);
            NullArgumentException.Check("obj", obj);
            IDictionary dictionary = GetThreadLocalDictionary();
            if (dictionary.Contains(id))
            {
                throw new DuplicateObjectException(id, obj, dictionary[id]);
            }
            dictionary[id] = obj;
        }

        #endregion

        #region Atomic attribute methods

        /// <summary>
        /// Serialises an atomic attribute value (string, int, decimal, double, float, byte, char, bool, long,
        /// short, datetime, unsigned) to an element.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="attributeName">The attribute name.</param>
        /// <param name="value">The value.</param>
        public static void WriteAttribute(XmlWriter writer, string attributeName, object value)
        {
            if (
                (value is System.Boolean || value is bool) &&
                !System.Convert.ToBoolean(value)
               )
            {
                // do nothing
            }
            else if (value is DateTime)
            {
                string s = System.Convert.ToString(
                    (DateTime)value,
                    System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat
                );
                writer.WriteAttributeString(attributeName, s.Replace("\0", ""));
            }
            else if (value != null)
            {
                writer.WriteAttributeString(attributeName, value.ToString().Replace("\0", ""));
            }
        }

        /// <summary>
        /// Serialises an enum value using the enum's string representation
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="enumValue">The enum value.</param>
        public static void WriteEnumAttribute<T>(XmlWriter writer, string attributeName, T enumValue)
        {
            writer.WriteAttributeString(attributeName, enumValue.ToString());                
        }

        /// <summary>
        /// Writes the id attribute.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="id">The id.</param>
        public static void WriteIdAttribute(XmlWriter writer, object id)
        {
            writer.WriteAttributeString(REPOSITORY_ELEMENT_ID_ATTRIBUTE_NAME, "" + id);
        }

        /// <summary>
        /// Retrieves the value of an atomic attribute (string, int, decimal, double, float, byte, char, bool, long,
        /// short, datetime, unsigned).
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">The attribute name.</param>
        /// <returns>the string value of this attribute; the attribute is mandatory, so an
        /// exception is thrown if it is not found.</returns>
        public static string ReadAttribute(XmlReader reader, string attributeName)
        {
            return StringCache.Intern(ReadAttribute(reader, attributeName, true));
        }

        /// <summary>
        /// Convenience method for returning an enumeration from a string
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        public static T ReadEnumAttribute<T>(XmlReader reader, string attributeName)
        {
            string result = ReadAttribute(reader, attributeName, true);
            return (T)Enum.Parse(typeof(T), result);
        }

        /// <summary>
        /// Retrieves the value of an atomic attribute (string, int, decimal, double, float, byte, char, bool, long,
        /// short, datetime, unsigned).
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">The attribute name.</param>
        /// <param name="mandatory">Indicates whether this attribute is mandatory or not.</param>
        /// <returns>the string value of the attribute, if the attribute is not found and it is
        /// mandatory then an exception is thrown - if it was not mandatory then null is returned.</returns>
        /// <exception cref="MandatoryAttributeNotFoundException">thrown if the attribute is mandatory and it is not found in the element.</exception>
        public static string ReadAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return StringCache.Intern(result);
        }

        public static int ReadIntegerAttribute(XmlReader reader, string attributeName)
        {
            return ReadIntegerAttribute(reader, attributeName, true);
        }

        public static byte ReadByteAttribute(XmlReader reader, string attributeName)
        {
            return ReadByteAttribute(reader, attributeName, true);
        }

        public static sbyte ReadSByteAttribute(XmlReader reader, string attributeName)
        {
            return ReadSByteAttribute(reader, attributeName, true);
        }

        public static char ReadCharAttribute(XmlReader reader, string attributeName)
        {
            return ReadCharAttribute(reader, attributeName, true);
        }

        public static uint ReadUnsignedIntegerAttribute(XmlReader reader, string attributeName)
        {
            return ReadUnsignedIntegerAttribute(reader, attributeName, true);
        }

        public static long ReadLongAttribute(XmlReader reader, string attributeName)
        {
            return ReadLongAttribute(reader, attributeName, true);
        }

        public static int ReadIntegerAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? 0 : System.Convert.ToInt32(result));
        }

        public static byte ReadByteAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? (byte)0 : System.Convert.ToByte(result));
        }

        public static sbyte ReadSByteAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? (sbyte)0 : System.Convert.ToSByte(result));
        }

        public static char ReadCharAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? (char)0 : System.Convert.ToChar(result));
        }

        public static short ReadInt16Attribute(XmlReader reader, string attributeName)
        {
            return ReadInt16Attribute(reader, attributeName, true);
        }

        public static ushort ReadUInt16Attribute(XmlReader reader, string attributeName)
        {
            return ReadUInt16Attribute(reader, attributeName, true);
        }

        public static uint ReadUInt32Attribute(XmlReader reader, string attributeName)
        {
            return ReadUInt32Attribute(reader, attributeName, true);
        }

        public static long ReadInt64Attribute(XmlReader reader, string attributeName)
        {
            return ReadInt64Attribute(reader, attributeName, true);
        }

        public static ulong ReadUInt64Attribute(XmlReader reader, string attributeName)
        {
            return ReadUInt64Attribute(reader, attributeName, true);
        }

        public static double ReadDoubleAttribute(XmlReader reader, string attributeName)
        {
            return ReadDoubleAttribute(reader, attributeName, true);
        }

        public static float ReadSingleAttribute(XmlReader reader, string attributeName)
        {
            return ReadSingleAttribute(reader, attributeName, true);
        }

        public static short ReadInt16Attribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? (short)0 : System.Convert.ToInt16(result));
        }

        public static ushort ReadUInt16Attribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? (ushort)0 : System.Convert.ToUInt16(result));
        }

        public static uint ReadUInt32Attribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? (uint)0 : System.Convert.ToUInt32(result));
        }

        public static long ReadInt64Attribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? (long)0 : System.Convert.ToInt64(result));
        }

        public static ulong ReadUInt64Attribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? (ulong)0 : System.Convert.ToUInt64(result));
        }

        public static double ReadDoubleAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? 0 : System.Convert.ToDouble(result));
        }

        public static float ReadSingleAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? 0 : System.Convert.ToSingle(result));
        }

        public static uint ReadUnsignedIntegerAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? 0 : System.Convert.ToUInt32(result));
        }

        public static long ReadLongAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? 0 : System.Convert.ToInt64(result));
        }

        public static Guid ReadGuidAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string result = reader.GetAttribute(attributeName);
            if (mandatory && result == null)
            {
                throw new MandatoryAttributeNotFoundException(attributeName, reader.Name, reader.Depth);
            }
            return (result == null ? Guid.Empty : new Guid(result));
        }

        public static bool ReadBooleanAttribute(XmlReader reader, string attributeName)
        {
            string result = ReadAttribute(reader, attributeName, false);
            return System.Convert.ToBoolean(result);
        }

        /// <summary>
        /// Reads the attribute representing the element id.
        /// </summary>
        /// <param name="reader">The reader.</param>
        public static int ReadIdAttribute(XmlReader reader)
        {
            return ReadIntegerAttribute(reader, REPOSITORY_ELEMENT_ID_ATTRIBUTE_NAME);
        }

        #endregion

        #region Object serialisation methods - strongly typed

        /// <summary>
        /// Reads the next node as an object.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="typeOfObjectToRead">Type of the object to read.</param>
        /// <exception cref="MissingDefaultConstructorException">thrown if the type does not expose a public default constructor used for deserialisation.</exception>
        public static IXmlSerializable ReadObject(XmlReader reader, Type typeOfObjectToRead)
        {
            NullArgumentException.Check("reader", reader);
            NullArgumentException.Check("typeOfObjectToRead", typeOfObjectToRead);
            if (!typeof(IXmlSerializable).IsAssignableFrom(typeOfObjectToRead))
            {
                throw new ArgumentException("Type to read must implement IXmlSerializable: " + typeOfObjectToRead.AssemblyQualifiedName);
            }

            IXmlSerializable result;

            if (IsReference(reader))
            {
                result = (IXmlSerializable)GetObjectFromReference(reader);
                reader.Read();
            }
            else
            {
                try
                {
                    result = (IXmlSerializable)Activator.CreateInstance(typeOfObjectToRead);
                    result.ReadXml(reader);
                }
                catch (MissingMethodException)
                {
                    throw new MissingDefaultConstructorException(typeOfObjectToRead);
                }
            }

            return result;
        }

        public static T ReadObject<T>(XmlReader reader) where T : class, IXmlSerializable, new()
        {
            NullArgumentException.Check("reader", reader);
            T result;

            if (IsReference(reader))
            {
                result = (T)GetObjectFromReference(reader);
                reader.Read();
            }
            else
            {
                result = new T();
                result.ReadXml(reader);
            }

            return result;
        }

        public static IXmlSerializable ReadObject(XmlReader reader, string elementName, Type typeOfObjectToRead)
        {
            if (reader.Name.Equals(elementName) && reader.NodeType != XmlNodeType.EndElement)
            {
                return ReadObject(reader, typeOfObjectToRead);
            }
            else
            {
                return null;
            }
        }

        public static T ReadObject<T>(XmlReader reader, string elementName) where T : class, IXmlSerializable, new()
        {
            if (reader.Name.Equals(elementName) && reader.NodeType != XmlNodeType.EndElement)
            {
                return ReadObject<T>(reader);
            }
            else
            {
                return default(T);
            }
        }

        /// <summary>
        /// Writes an object as an element. Note that null objects will not be written.
        /// If the object will be used by references later then the id of the object
        /// should be provided - this is used to maintain a dictionary of objects to
        /// be referenced later. If the object is not named then a null id should be
        /// passed in. If an object with the specified id has already been written then
        /// the current one will not be written, but a reference will instead - the
        /// object should not be changed since the id has been set.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="id">The id.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="objectToWrite">The object.</param>
        public static void WriteObject(XmlWriter writer, object id, IXmlSerializable objectToWrite, string elementName)
        {
            if (objectToWrite != null)
            {       
                writer.WriteStartElement(elementName);
                if (id != null && DictionaryContainsObject(id))
                {
                    WriteReferenceAttribute(writer, id);
                }
                else
                {
                    objectToWrite.WriteXml(writer);
                }
                writer.WriteEndElement();
            }
        }
        #endregion

        #region Object serialisation methods - type variable

        public static IXmlSerializable ReadTypedObject(XmlReader reader)
        {
            IXmlSerializable result;

            if (IsReference(reader))
            {
                result = (IXmlSerializable)GetObjectFromReference(reader);
                reader.Read();
            }
            else
            {
                string actualTypeString = ReadAttribute(reader, "actualType");
                Type actualType = Type.GetType(actualTypeString);
                if (actualType == null)
                {
                    throw new UnrecognisedTypeException(actualTypeString);
                }
                if (!typeof(IXmlSerializable).IsAssignableFrom(actualType))
                {
                    throw new UnsuitableTypeException(actualTypeString);
                }
                try
                {
                    result = (IXmlSerializable)Activator.CreateInstance(actualType);
                    result.ReadXml(reader);
                }
                catch (MissingMethodException)
                {
                    throw new MissingDefaultConstructorException(actualType);
                }
            }

            return result;
        }

        public static T ReadTypedObject<T>(XmlReader reader) where T : class, IXmlSerializable
        {
            T result;

            if (IsReference(reader))
            {
                result = (T)GetObjectFromReference(reader);
                reader.Read();
            }
            else
            {
                string actualTypeString = ReadAttribute(reader, "actualType");
                Type actualType = Type.GetType(actualTypeString);

                if (actualType == null)
                {
                    throw new UnrecognisedTypeException(actualTypeString);
                }
                if (!typeof(T).IsAssignableFrom(actualType))
                {
                    throw new UnsuitableTypeException(actualTypeString);
                }

                try
                {
                    result = (T)Activator.CreateInstance(actualType);
                    result.ReadXml(reader);
                }
                catch (MissingMethodException)
                {
                    throw new MissingDefaultConstructorException(actualType);
                }
            }

            return result;
        }

        public static void WriteTypedObject(XmlWriter writer, object id, IXmlSerializable objectToWrite, string elementName)
        {
            NullArgumentException.Check("writer", writer);
            NullArgumentException.Check("objectToWrite", objectToWrite);

            writer.WriteStartElement(elementName);

            if (id != null && DictionaryContainsObject(id))
            {
                WriteReferenceAttribute(writer, id);
            }
            else
            {
                Type runtimeType = objectToWrite.GetType();
                WriteTypeAttribute(writer, "actualType", runtimeType);
                objectToWrite.WriteXml(writer);
            }

            writer.WriteEndElement();
        }

        public static void WriteTypedObject(XmlWriter writer, IXmlSerializable objectToWrite, string elementName)
        {
            WriteTypedObject(writer, null, objectToWrite, elementName);
        }

        public static void WriteTypeAttribute(XmlWriter writer, string attriuteName, Type type)
        {
            WriteAttribute(writer, attriuteName, GetQualifiedTypeName(type));
        }

        public static Type ReadTypeAttribute(XmlReader reader, string attributeName)
        {
            string typeString = ReadAttribute(reader, attributeName);
            return Type.GetType(typeString);
        }

        public static Type ReadTypeAttribute(XmlReader reader, string attributeName, bool mandatory)
        {
            string typeString = ReadAttribute(reader, attributeName, mandatory);
            if (typeString != null)
            {
                return Type.GetType(typeString);
            }
            return null;
        }

        public static void ReadTypeAttribute(XmlReader reader, string attributeName, out Type type)
        {
            string typeString = ReadAttribute(reader, attributeName);
            type = Type.GetType(typeString);
        }

        #endregion

        #region Object Serialisation methods - variant atomic type

        /// <summary>
        /// Serialises an atomic value (string, int, datetime, short, bool, byte, char, decimal etc) on an attribute
        /// - when deserialising values of this type then the variant type serialisation methods must be called.
        /// Due to boxing and unboxing this method will slightly slow down serialisation however the advantage
        /// obtained is that no type needs to be passed in to the deserialisation method which may simplify and
        /// speed up the caller's code, since this can be stored in known structures where the type is generally
        /// not required.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="value">The value.</param>
        public static void WriteObjectAttribute(XmlWriter writer, string attributeName, object value)
        {
            if (value != null)
            {
                WriteAttribute(writer, attributeName + "-t", value.GetType().Name);
                WriteAttribute(writer, attributeName, value);
            }
        }

        /// <summary>
        /// Convenience method for converting the object to the correct type.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        public static T ReadObjectAttribute<T>(XmlReader reader, string attributeName)
        {
            return (T)ReadObjectAttribute(reader, attributeName);
        }

        /// <summary>
        /// Deserialises an object attribute written with WriteObjectAttribute. If no type
        /// attribute is present then null is returned.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        public static object ReadObjectAttribute(XmlReader reader, string attributeName)
        {
            string typeString = ReadAttribute(reader, attributeName + "-t", false);
			
            if (typeString != null)
            {
                typeString = typeString.ToLower();
                switch (typeString)
                {
                    case "string":
                        return ReadAttribute(reader, attributeName);
                    case "int32":
                        return ReadIntegerAttribute(reader, attributeName);
                    case "datetime":
                        return ReadDateTimeAttribute(reader, attributeName);
                    case "decimal":
                        return ReadDecimalAttribute(reader, attributeName);
                    case "boolean":
                        return ReadBooleanAttribute(reader, attributeName);
                    case "byte":
                        return ReadByteAttribute(reader, attributeName);
                    case "sbyte":
                        return ReadSByteAttribute(reader, attributeName);
                    case "int16":
                        return ReadInt16Attribute(reader, attributeName);
                    case "uint16":
                        return ReadUInt16Attribute(reader, attributeName);
                    case "uint32":
                        return ReadUInt32Attribute(reader, attributeName);
                    case "int64":
                        return ReadInt64Attribute(reader, attributeName);
                    case "uint64":
                        return ReadUInt64Attribute(reader, attributeName);
                    case "char":
                        return ReadCharAttribute(reader, attributeName);
                    case "double":
                        return ReadDoubleAttribute(reader, attributeName);
                    case "single":
                        return ReadSingleAttribute(reader, attributeName);
                    case "dbnull":
                        return DBNull.Value;
                    default:
                        throw new UnsupportedObjectTypeException(typeString);
                }
            }
            else
            {
                return null;
            }
        }

        public static DateTime ReadDateTimeAttribute(XmlReader reader, string attributeName)
        {
            string dateString = ReadAttribute(reader, attributeName);
            return System.Convert.ToDateTime(
                dateString,
                System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat
            );
        }

        public static Decimal ReadDecimalAttribute(XmlReader reader, string attributeName)
        {
            string decimalString = ReadAttribute(reader, attributeName);
            return Decimal.Parse(decimalString);
        }

        #endregion

        #region Low-level serialisation methods

        /// <summary>
        /// Reads past any attributes so that the innertext of the current node can be accessed.
        /// </summary>
        /// <param name="reader">The reader.</param>
        public static void ReadPastAttributes(XmlReader reader)
        {
            if (reader.NodeType == XmlNodeType.Element)
            {
                reader.Read();
            }
            
            while (reader.NodeType == XmlNodeType.Attribute || reader.NodeType == XmlNodeType.Whitespace)
            {
                reader.Read();
            }

        }
        
        /// <summary>
        /// Writes an object as an element. Note that null objects will not be written.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializable">The object.</param>
        public static void WriteObject(XmlWriter writer, string elementName, IXmlSerializable serializable)
        {
            if (serializable != null)
            {
                writer.WriteStartElement(elementName);
                serializable.WriteXml(writer);
                writer.WriteEndElement();
            }
        }

        /// <summary>
        /// Reads a serialized object from a node, or sets the object to null if the
        /// nodes's element name is not the value specified.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="type">The type.</param>
        /// <param name="serializable">The object - if the passed in value is not null it will be overwritten with the new value.</param>
        public static void ReadObject(XmlReader reader, string elementName, Type type, ref IXmlSerializable serializable)
        {
            if (reader.Name.Equals(elementName) && reader.NodeType != XmlNodeType.EndElement)
            {
                serializable = (IXmlSerializable)Activator.CreateInstance(type);
                serializable.ReadXml(reader);
            }
            else
            {
                serializable = null;
            }
        }

        /// <summary>
        /// Reads a collection of objects of the same element name. The actual type of the object preserved in the XML
        /// as an attribute ActualType.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializables">The objects.</param>
        public static void ReadTypedCollection(XmlReader reader, string elementName, ref ICollection serializables)
        {
            IList list = new ArrayList();

            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                IXmlSerializable serializable = ReadTypedObject(reader);
                list.Add(serializable);
            }

            serializables = list;
        }

        /// <summary>
        /// Reads a collection of objects of the same element name. The actual type of the object preserved in the XML
        /// as an attribute ActualType.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializables">The objects.</param>
        public static void ReadTypedCollection<T>(XmlReader reader, string elementName, ref ICollection<T> serializables) where T : class, IXmlSerializable
        {
            ArgumentHelper.CheckNotNull("reader", reader);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            if (serializables == null)
            {
                serializables = new List<T>();
            }
            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                T serializable = ReadTypedObject<T>(reader);
                serializables.Add(serializable);
            }
        }

        /// <summary>
        /// Reads a collection of objects of the same element name. The actual type of the object preserved in the XML
        /// as an attribute ActualType.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializables">The objects.</param>
        public static void ReadTypedCollection<T>(XmlReader reader, string elementName, out List<T> serializables) where T : class, IXmlSerializable
        {
            ArgumentHelper.CheckNotNull("reader", reader);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            serializables = new List<T>();
            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                T serializable = ReadTypedObject<T>(reader);
                serializables.Add(serializable);
            }
        }

        /// <summary>
        /// Reads a collection of objects of the same element name. The actual type of the object preserved in the XML
        /// as an attribute ActualType.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializables">The objects.</param>
        public static void ReadTypedCollection<T>(XmlReader reader, string elementName, out IList<T> serializables) where T : class, IXmlSerializable
        {
            ArgumentHelper.CheckNotNull("reader", reader);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            serializables = new List<T>();
            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                T serializable = ReadTypedObject<T>(reader);
                serializables.Add(serializable);
            }
        }

        /// <summary>
        /// Writes a collection of objects of the same element name. The actual type of the object preserved in the XML
        /// as an attribute ActualType.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializables">The objects.</param>
        public static void WriteTypedCollection(XmlWriter writer, string elementName, ICollection serializables)
        {
            if (serializables != null)
            {
                foreach (IXmlSerializable item in serializables)
                {
                    WriteTypedObject(writer, null, item, elementName);
                }
            }
        }

        /// <summary>
        /// Writes a collection of objects of the same element name. The actual type of the object preserved in the XML
        /// as an attribute ActualType.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializables">The objects.</param>
        public static void WriteTypedCollection<T>(XmlWriter writer, string elementName, ICollection<T> serializables) where T : class, IXmlSerializable
        {
            if (serializables != null)
            {
                foreach (T item in serializables)
                {
                    WriteTypedObject(writer, item, elementName);
                }
            }
        }

        /// <summary>
        /// Writes out a collection of objects. this method must be called from the context of the container element for this collection, so
        /// if this method writes out a collection of books then it must be called in a context where the element name represents a container
        /// of books - e.g. &lt;books &gt;&lt;/books&gt;
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializables">The objects.</param>
        public static void WriteCollection(XmlWriter writer, string elementName, ICollection serializables)
        {
            if (serializables != null)
            {
                foreach (IXmlSerializable item in serializables)
                {
                    writer.WriteStartElement(elementName);
                    item.WriteXml(writer);
                    writer.WriteEndElement();
                }
            }
        }

        /// <summary>
        /// Writes out the bits of a bit array (with no duplicate object handling).
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="bitArray">The bit array.</param>
        public static void WriteBitArray(XmlWriter writer, string elementName, BitArray bitArray)
        {
            if (bitArray != null)
            {
                writer.WriteStartElement(elementName);
                writer.WriteAttributeString("s", "" + bitArray.Count);
                for (int i = 0; i < bitArray.Count; i++)
                {
                    bool bit = bitArray.Get(i);
                    writer.WriteAttributeString("b" + i, (bit ? "1" : "0"));
                }
                writer.WriteEndElement();
            }
        }

        /// <summary>
        /// Writes out a generic collection of objects, each as an element of the given name.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializables">The serializables.</param>
        public static void WriteCollection<T>(XmlWriter writer, string elementName, List<T> serializables) where T : class, IXmlSerializable, new()
        {
            if (serializables != null)
            {

                foreach (T item in serializables)
                {
                    WriteObject(writer, elementName, item);
                }
            }
        }

        /// <summary>
        /// Read a generic collection of objects from XML
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="serializables">The serializables.</param>
        public static void ReadCollection<T>(XmlReader reader, string elementName, out List<T> serializables) where T : class, IXmlSerializable, new()
        {
            List<T> list = new List<T>();

            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                T t = new T();
                t.ReadXml(reader);
                list.Add(t);
            }

            serializables = list;
        }

        /// <summary>
        /// Read a collection of untyped objects from XML
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="type">The type.</param>
        /// <param name="serializables">The serializables.</param>
        public static void ReadCollection(XmlReader reader, string elementName, Type type, ref IList serializables)
        {
            IList list = new ArrayList();

            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                IXmlSerializable item = (IXmlSerializable)Activator.CreateInstance(type);
                item.ReadXml(reader);
                list.Add(item);
            }

            serializables = list;
        }

        /// <summary>
        /// Reads out the bits of a bit array (with no duplicate object handling).
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="bitArray">The bit array.</param>
        public static void ReadBitArray(XmlReader reader, string elementName, ref BitArray bitArray)
        {
            bitArray = null;
            if (reader.Name.Equals(elementName))
            {
                int count = System.Convert.ToInt32(reader.GetAttribute("s"));
                bitArray = new BitArray(count);
                for (int i = 0; i < count; i++)
                {
                    bool bit = (System.Convert.ToInt32(reader.GetAttribute(i + 1)) > 0);
                    bitArray.Set(i, bit);
                }
                ReadPastAttributes(reader);
            }
        }

        /// <summary>
        /// Writes out a string collection.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="strings">The strings.</param>
        public static void WriteStringCollection(XmlWriter writer, string elementName, IList strings)
        {
            if (strings != null)
            {
                foreach (string item in strings)
                {
                    writer.WriteElementString(elementName, item);
                }
            }
        }

        /// <summary>
        /// Writes out a string collection.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="strings">The strings.</param>
        public static void WriteStringCollection(XmlWriter writer, string elementName, List<string> strings)
        {
            if (strings != null)
            {
                foreach (string item in strings)
                {
                    writer.WriteElementString(elementName, item);
                }
            }
        }

        /// <summary>
        /// Reads a string collection.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="strings">The strings.</param>
        public static void ReadStringCollection(XmlReader reader, string elementName, ref IList strings)
        {
            IList list = new ArrayList();

            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                list.Add(reader.ReadElementString());
            }

            strings = list;
        }

        /// <summary>
        /// Reads a string collection.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="strings">The strings.</param>
        public static void ReadStringCollection(XmlReader reader, string elementName, out List<string> strings)
        {
            List<string> list = new List<string>();

            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                list.Add(reader.ReadElementString());
            }

            strings = list;
        }

        /// <summary>
        /// Reads a string value from its XML representation.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="result">The result.</param>
        public static void ReadAttribute(XmlReader reader, string attributeName, ref string result)
        {
            result = ReadAttribute(reader, attributeName, false);
        }

        /// <summary>
        /// Reads a boolean value from its XML representation.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="result">The result.</param>
        public static void ReadAttribute(XmlReader reader, string attributeName, ref bool result)
        {
            result = ReadBooleanAttribute(reader, attributeName);
        }

        /// <summary>
        /// Reads a datetime value from its XML representation.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="result">The result.</param>
        public static void ReadAttribute(XmlReader reader, string attributeName, ref DateTime result)
        {
            result = ReadDateTimeAttribute(reader, attributeName);
        }

        /// <summary>
        /// Reads a integer value from its XML representation.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="result">The result.</param>
        public static void ReadAttribute(XmlReader reader, string attributeName, ref int result)
        {
            result = ReadIntegerAttribute(reader, attributeName);
        }

        /// <summary>
        /// Reads a short value from its XML representation.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="result">The result.</param>
        public static void ReadAttribute(XmlReader reader, string attributeName, ref short result)
        {
            result = ReadInt16Attribute(reader, attributeName);
        }

        /// <summary>
        /// Reads an unsigned value from its XML representation.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="result">The result.</param>
        public static void ReadAttribute(XmlReader reader, string attributeName, out uint result)
        {
            result = ReadUnsignedIntegerAttribute(reader, attributeName);
        }

        /// <summary>
        /// Reads a long value from its XML representation.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="result">The result.</param>
        public static void ReadAttribute(XmlReader reader, string attributeName, ref long result)
        {
            result = ReadLongAttribute(reader, attributeName);
        }

        /// <summary>
        /// Reads a char value from its XML representation.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="result">The result.</param>
        public static void ReadAttribute(XmlReader reader, string attributeName, ref char result)
        {
            result = ReadAttribute(reader, attributeName)[0];
        }

        /// <summary>
        /// Reads a Guid value from its XML representation.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="result">The result.</param>
        public static void ReadAttribute(XmlReader reader, string attributeName, ref Guid result)
        {
            result = ReadGuidAttribute(reader, attributeName, true);
        }

        /// <summary>
        /// Writes out a dictionary of keys to serialisable values. The key is written as an
        /// attribute called 'k' and a non-null value as a child element called 'v'.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="dictionary">The dictionary.</param>
        public static void WriteDictionary(XmlWriter writer, string elementName, IDictionary dictionary)
        {
            ArgumentHelper.CheckNotNull("writer", writer);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            if (dictionary != null)
            {
                foreach (DictionaryEntry item in dictionary)
                {
                    writer.WriteStartElement(elementName);
                    WriteAttribute(writer, "k", item.Key.ToString());
                    IXmlSerializable value = (IXmlSerializable)item.Value;
                    if (value != null)
                    {
                        writer.WriteStartElement("v");
                        value.WriteXml(writer);
                        writer.WriteEndElement();                        
                    }
                    writer.WriteEndElement();
                }
            }
        }

        /// <summary>
        /// Reads in an untyped dictionary from XML. The key and value types must be specified.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="valueType">Type of the entry.</param>
        /// <param name="keyType">Type of the key.</param>
        /// <param name="dictionary">The dictionary.</param>
        public static void ReadDictionary(XmlReader reader, string elementName, Type valueType, Type keyType, ref  IDictionary dictionary)
        {
            ArgumentHelper.CheckNotNull("reader", reader);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);
            ArgumentHelper.CheckNotNull("valueType", valueType);
            ArgumentHelper.CheckNotNull("keyType", keyType);

            string keyString = "";
            while (reader.Name.Equals(elementName))
            {
                ReadAttribute(reader, "k", ref keyString);
                bool isEmptyEntry = reader.IsEmptyElement;
                ReadPastAttributes(reader);
                IXmlSerializable value = null;
                if (!isEmptyEntry && reader.Name.Equals("v") && (reader.NodeType != XmlNodeType.EndElement))
                {
                    value = (IXmlSerializable)Activator.CreateInstance(valueType);
                    value.ReadXml(reader);
                }
                object key = keyString;
                if (!keyType.IsAssignableFrom(typeof(string)))
                {
                    key = Activator.CreateInstance(keyType, new object [] {keyString});
                }
                else
                {
                    key = StringCache.Intern((string) key);
                }

                if (dictionary == null)
                {
                    dictionary = new Hashtable();
                }
                dictionary[key] = value;
                if (!isEmptyEntry)
                {
                    reader.ReadEndElement();
                }
            }
        }

        /// <summary>
        /// Writes out a dictionary that uses a string key. The key is written as an attribute
        /// called 'k' and the value as an element called 'v'.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="dictionary">The dictionary.</param>
        public static void WriteDictionary<TValue>(XmlWriter writer, string elementName, Dictionary<string, TValue> dictionary) where TValue : class, IXmlSerializable, new()
        {
            ArgumentHelper.CheckNotNull("writer", writer);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            if (dictionary != null)
            {
                foreach (KeyValuePair<string, TValue> pair in dictionary)
                {
                    writer.WriteStartElement(elementName);
                    WriteAttribute(writer, "k", pair.Key);
                    WriteObject(writer, "v", pair.Value);
                    writer.WriteEndElement();
                }
            }
        }

        /// <summary>
        /// Reads a dictionary.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="dictionary">The dictionary.</param>
        public static void ReadDictionary<TValue>(XmlReader reader, string elementName, out Dictionary<string, TValue> dictionary) where TValue : class, IXmlSerializable, new()
        {
            ArgumentHelper.CheckNotNull("reader", reader);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            dictionary = new Dictionary<string, TValue>();

            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                using (new EndElementReader(reader))
                {
                    string key = ReadAttribute(reader, "k");
                    ReadPastAttributes(reader);
                    TValue value = ReadObject<TValue>(reader, "v");
                    dictionary[key] = value;                    
                }
            }
        }

        /// <summary>
        /// Writes out a dictionary of serialisable keys with serialisable values. The key is written as an element called 'k' and
        /// the value as an element called 'v'.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="dictionary">The dictionary.</param>
        public static void WriteDictionary<TKey, TValue>(XmlWriter writer, string elementName, IDictionary<TKey, TValue> dictionary)
            where TKey: class, IXmlSerializable, new() 
            where TValue: class, IXmlSerializable, new()
        {
            ArgumentHelper.CheckNotNull("writer", writer);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            if (dictionary != null)
            {
                foreach (KeyValuePair<TKey, TValue> pair in dictionary)
                {
                    writer.WriteStartElement(elementName);
                    WriteObject(writer, "k", pair.Key);
                    WriteObject(writer, "v", pair.Value);
                    writer.WriteEndElement();
                }
            }
        }

        /// <summary>
        /// Reads from XML a dictionary of serialisable keys with serialisable values. The key is written as an element called 'k' and
        /// the value as an element called 'v'.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="dictionary">The dictionary.</param>
        public static void ReadDictionary<TKey, TValue>(XmlReader reader, string elementName, out Dictionary<TKey, TValue> dictionary)
            where TKey : class, IXmlSerializable, new()
            where TValue : class, IXmlSerializable, new()
        {
            ArgumentHelper.CheckNotNull("reader", reader);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            dictionary = new Dictionary<TKey, TValue>();

            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                using (new EndElementReader(reader))
                {
                    ReadPastAttributes(reader);
                    TKey key = ReadObject<TKey>(reader, "k");
                    TValue value = ReadObject<TValue>(reader, "v");
                    dictionary[key] = value;
                }
            }
        }

        /// <summary>
        /// Writes out a dictionary of serialisable keys with serialisable values - the type of keys and values will also be serialised.
        /// The key is written as an element called 'k' and the value as an element called 'v'.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="dictionary">The dictionary.</param>
        public static void WriteTypedDictionary<TKey, TValue>(XmlWriter writer, string elementName, Dictionary<TKey, TValue> dictionary)
            where TKey : class, IXmlSerializable
            where TValue : class, IXmlSerializable
        {
            ArgumentHelper.CheckNotNull("writer", writer);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            if (dictionary != null)
            {
                foreach (KeyValuePair<TKey, TValue> pair in dictionary)
                {
                    writer.WriteStartElement(elementName);
                    WriteTypedObject(writer, pair.Key, "k");
                    TValue value = pair.Value;
                    if (null != value)
                    {
                        WriteTypedObject(writer, value, "v");
                    }
                    writer.WriteEndElement();
                }
            }
        }

        /// <summary>
        /// Reads from XML a dictionary of serialisable keys with serialisable values - the type of keys and values also serialised and deserialised.
        /// The key is written as an element called 'k' and the value as an element called 'v'.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <param name="dictionary">The dictionary.</param>
        public static void ReadTypedDictionary<TKey, TValue>(XmlReader reader, string elementName, out Dictionary<TKey, TValue> dictionary)
            where TKey : class, IXmlSerializable
            where TValue : class, IXmlSerializable
        {
            ArgumentHelper.CheckNotNull("reader", reader);
            ArgumentHelper.CheckNotNullOrEmpty("elementName", elementName);

            dictionary = new Dictionary<TKey, TValue>();

            while (reader.Name.Equals(elementName) && !(reader.NodeType == XmlNodeType.EndElement))
            {
                using (new EndElementReader(reader))
                {
                    ReadPastAttributes(reader);
                    TKey key = ReadTypedObject<TKey>(reader);
                    TValue value = null;
                    if (reader.Name.Equals("v") && (reader.NodeType != XmlNodeType.EndElement))
                    {
                        value = ReadTypedObject<TValue>(reader);
                    }
                    dictionary[key] = value;
                }
            }
        }

        /// <summary>
        /// Reads in a list of untyped atomic values (string, int, decimal, double, bool, datetime etc) as dumb bytes;
        /// bytes that name any other type are refused.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="elementName">Name of the element.</param>
        /// <returns>An array of objects (not strongly typed, must be cast to the correct type by the caller)</returns>
        public static object[] ReadObjectsAsBytes(XmlReader reader, string elementName)
        {
            if (reader.Name.Equals(elementName) && (reader.NodeType != XmlNodeType.EndElement))
            {
                IFormatter formatter = new BinaryFormatter();
                formatter.Binder = new AtomicValuesBinder();
                string base64 = ReadAttribute(reader, "data");
                ReadPastAttributes(reader);
			

                using (MemoryStream memStream = new MemoryStream(ConvertToBytes(base64)))
                {
                    return (object[])formatter.Deserialize(memStream);
                }
            }
            else
            {
                return null;
            }			
        }

        public static void WriteObjectsAsBytes(XmlWriter writer, string elementName, object[] objects)
        {
            if (objects != null)
            {
                IFormatter formatter = new BinaryFormatter();
                using (MemoryStream memStream = new MemoryStream())
                {
                    formatter.Serialize(memStream, objects);
                    byte[] buf = memStream.GetBuffer();
                    writer.WriteStartElement(elementName);
                    XmlSerialisationHelper.WriteAttribute(writer, "data", ConvertToString(buf));
                    writer.WriteEndElement();
                }
            }
        }

        /// <summary>
        /// Asserts that the element has no attributes, if there are any then by default
        /// an exception is thrown.
        /// </summary>
        /// <param name="reader">The reader.</param>
        public static void AssertNoAttributes(XmlReader reader)
        {
            if (reader.HasAttributes)
            {
                throw new ApplicationException("Expected no attributes for a " + reader.Name + " node, but some were present");
            }
        }     

        #endregion

        #region Schema production methods

        public static XmlQualifiedName ProduceSimpleTypeSchema<T>(XmlSchemaSet set) where T: IXmlSerializable
        {
            NullArgumentException.Check("set", set);
            XmlSchema schema = new XmlSchema();
            string typeName = typeof(T).Name;
            schema.Id = typeName;
            schema.TargetNamespace = URN_LANSARIO_TYPES;

            XmlSchemaComplexType complexType = new XmlSchemaComplexType();
            complexType.Name = typeName;
            XmlSchemaElement element = new XmlSchemaElement();
            element.Name = typeName;
            XmlQualifiedName qname = new XmlQualifiedName(typeName, URN_LANSARIO_TYPES);
            element.SchemaTypeName = qname;
            schema.Items.Add(complexType);
            schema.Items.Add(element);
            set.Add(schema);
            return qname;
        }

        #endregion

        #region Helper methods

        /// <summary>
        /// Converts a hex encoded byte string to an array of bytes
        /// </summary>
        /// <param name="hexString">The hex string.</param>
        private static byte[] ConvertToBytes(string hexString)
        {
            byte[] result = new byte[hexString.Length / 2];
            int j = 0;
            for (int i = 0; i < result.Length; i++)
            {
                result[i] = XmlSerialisationHelper.HexToByte(hexString[j], hexString[j + 1]);
                j += 2;
            }
            return result;
        }

        /// <summary>
        /// Converts an array of bytes to a string representation (hex encoded).
        /// </summary>
        /// <param name="bytes">The bytes.</param>
        private static string ConvertToString(byte[] bytes)
        {
            StringBuilder sb = new StringBuilder(bytes.Length * 2);
            for (int i = 0; i < bytes.Length; i++)
            {
                sb.Append(bytes[i].ToString("X2"));
            }

            return sb.ToString();
        }

        private static byte HexToByte(char first, char second)
        {
            return byte.Parse(new StringBuilder().Append(first).Append(second).ToString(),
                              System.Globalization.NumberStyles.HexNumber);
        }

        /// <summary>
        /// Binds no type: the formatter reads atomic values and arrays of them without binding one.
        /// </summary>
        private class AtomicValuesBinder : SerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                throw new UnsupportedObjectTypeException(typeName);
            }
        }

        #endregion

        /// <summary>
        /// Clears the thread local dictionary used for deserialisation.
        /// </summary>
        internal static void ClearThreadLocalDictionary()
        {
            GetThreadLocalDictionary().Clear();
        }

        internal static bool DictionaryContainsObject(object id)
        {
            return GetThreadLocalDictionary().Contains(id.ToString());
        }

        private static IDictionary GetThreadLocalDictionary()
        {
            LocalDataStoreSlot dictionarySlot = Thread.GetNamedDataSlot(DICTIONARY_DATA_STORE_SLOT_NAME);
            IDictionary dictionary = (IDictionary)Thread.GetData(dictionarySlot);

            if (dictionary == null)
            {
                dictionary = new Hashtable();
                Thread.SetData(dictionarySlot, dictionary);
            }

            return dictionary;
        }

        private static string GetQualifiedTypeName(Type type)
        {
            string typeName = type.FullName;
            string assemblyName = type.Assembly.FullName;
            // ignore version and culture...
            if (assemblyName.IndexOf(',') != -1)
            {
                assemblyName = StringUtil.BeforeFirst(assemblyName, ',');
            }
            return typeName + ", " + assemblyName;
        }
    }
}

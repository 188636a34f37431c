using System;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util
{
    /// <summary>
    /// USAGE: ApiFault serializedFault = XmlSerializerHelper.Deserialize<ApiFault>(xmlstring);
    /// USAGE: XmlSerializerHelper.Serialize<ApiFault>(apifaultEntity); 
    /// USAGE: If a class is to be serialized which is a member of a namespace
    /// there are differences which need to be accounted for:
    /// Fields within the XML will be qualified by the namespace
    /// 
    /// It may be that the 'using System.Xml.Serialization;' statement might no longer be needed
    /// Applying the [XmlRoot] attribute somehow masks the need for it.
    /// </summary>
    public static class XmlSerializerHelper
    {
        /// <summary>
        /// Serialize the object of type <T> to string
        /// </summary>
        /// <param name="target">object of type <T></param>
        /// <returns>xml data in string</returns>
        public static string Serialize<T>(T target) where T : class
        {
            // Null targets are rejected here. Deserialize has no such check, and a null string
            // throws from GetBytes.
            ArgumentHelper.CheckNotNull("target", target);

            String XmlizedString = null;
            MemoryStream memoryStream = new MemoryStream();
            XmlSerializer xs = new XmlSerializer(typeof(T));
            // Encoding.UTF8 makes the writer emit a byte order mark. GetString keeps it, so the
            // returned text begins with U+FEFF and declares utf-8.
            XmlTextWriter xmlTextWriter = new XmlTextWriter(memoryStream, Encoding.UTF8);
            xs.Serialize(xmlTextWriter, target);
            memoryStream = (MemoryStream)xmlTextWriter.BaseStream;
            XmlizedString = UTF8ByteArrayToString(memoryStream.ToArray());
            return XmlizedString;
        }

        /// <summary>
        /// Deserialize a xml string to object of type <T> 
        /// </summary>
        /// <param name="xmlString">xml data in string</param>
        /// <returns>object of type <T></returns>
        public static T Deserialize<T>(string xmlString) where T : class
		{
            XmlSerializer xs = new XmlSerializer(typeof(T));
            // Re-encoding turns a leading U+FEFF back into the UTF-8 byte order mark, which the
            // reader accepts, so Serialize output can be read back as it is.
            MemoryStream memoryStream = new MemoryStream(StringToUTF8ByteArray(xmlString));
            XmlReaderSettings settings = new XmlReaderSettings();
            // Input that contains a DOCTYPE throws. With a null resolver, no external resources
            // are loaded.
            settings.DtdProcessing = DtdProcessing.Prohibit;
            settings.XmlResolver = null;
            XmlReader xmlReader = XmlReader.Create(memoryStream, settings);
            return xs.Deserialize(xmlReader) as T;
        }

        static string UTF8ByteArrayToString(byte[] characters)
        {
            UTF8Encoding encoding = new UTF8Encoding();
            string constructedString = encoding.GetString(characters);
            return (constructedString);
        }

        static Byte[] StringToUTF8ByteArray(String pXmlString)
        {
            UTF8Encoding encoding = new UTF8Encoding();
            return encoding.GetBytes(pXmlString);
        }
    }
}

// Stand-in for Torvodex.onVision.WSDataProvider.XmlObject: the base of the data objects that travel as XML
// between the web client and the report engine (XmlSerializer form).
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace Torvodex.onVision.WSDataProvider
{
	public abstract class XmlObject
	{
		/// <summary>Reads an object of type T from its XML text.</summary>
		public static T Load<T>(string xml)
		{
			var serializer = new XmlSerializer(typeof(T));
			using (var reader = XmlReader.Create(new StringReader(xml), new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
			{
				return (T)serializer.Deserialize(reader);
			}
		}

		/// <summary>The object's XML text, without XML declaration.</summary>
		public string Save()
		{
			var serializer = new XmlSerializer(GetType());
			var builder = new StringBuilder();
			var namespaces = new XmlSerializerNamespaces();
			namespaces.Add(string.Empty, string.Empty);
			using (var writer = XmlWriter.Create(builder, new XmlWriterSettings { OmitXmlDeclaration = true }))
			{
				serializer.Serialize(writer, this, namespaces);
			}
			return builder.ToString();
		}

		public override string ToString()
		{
			return Save();
		}
	}

	/// <summary>An error the report server reports.</summary>
	public class WSException : Exception
	{
		public WSException() { }
		public WSException(string message) : base(message) { }
		public WSException(string message, Exception inner) : base(message, inner) { }
	}

	/// <summary>Where a jump or action opens its target.</summary>
	public enum BrowserWindow
	{
		PARENT,
		NEW
	}
}

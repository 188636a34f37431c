/*
 * Gives an ArrayList of atomic values (primitives, strings, decimals and DateTimes) its own XML
 * form for XmlSerializer. WriteXml writes an arraylist element in the NS namespace with one item
 * per entry; each item carries its type's assembly-qualified name and holds the value as
 * XmlSerializer writes it. ReadXml walks the same shape, loads each named type, checks that it is
 * atomic and deserialises the value into the list. HashtableEntry is a plain pair of strings.
 */
using System;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using LansaRio.Common.Util.Io;

namespace LansaRio.Common.Util.Types
{
    /// <summary>
	/// Summary description for HashtableEntry.
	/// </summary>
	public class HashtableEntry
	{
		public HashtableEntry()
		{
		}

		public string key;
		public string value;
	}

	/// <summary>
	/// Summary description for SerializableArrayList.
	/// </summary>
	[Serializable]
	public class SerializableArrayList : System.Collections.ArrayList,
		IXmlSerializable
	{
		public SerializableArrayList()
		{
		}

		private const string NS =
			"http://www.lansario.com/xml/serialization/hashtable/SerializableArrayList";

		public XmlSchema GetSchema() 
		{
			string schemaString = @"<xs:schema id='SerializableArrayList' targetNamespace='http://www.lansario.com/xml/serialization/hashtable/SerializableArrayList'
									elementFormDefault='qualified' xmlns='http://www.lansario.com/xml/serialization/hashtable/SerializableArrayList' 
									xmlns:mstns='http://www.lansario.com/xml/serialization/hashtable/SerializableArrayList' 
									xmlns:xs='http://www.w3.org/2001/XMLSchema'>
										<xs:complexType name='ArrayListType'>
											<xs:sequence>
												<xs:element name='item' type='ItemType' maxOccurs='unbounded' />
											</xs:sequence>
										</xs:complexType>
										<xs:complexType name='ItemType'>
											<xs:sequence>
												<xs:element name='value' type='xs:string' />
											</xs:sequence>
										</xs:complexType>
										<xs:element name='arraylist' type='mstns:ArrayListType'></xs:element>
									</xs:schema>";
			
			return XmlSchema.Read(new System.IO.StringReader(schemaString), null);

		}

		public void ReadXml(XmlReader r)
		{
			// Steps past the start tag of the wrapper element that the serializer stands on.
			// ReadStartElement then skips any whitespace and requires arraylist in NS, throwing
			// otherwise.
			r.Read();
			r.ReadStartElement("arraylist", NS);

			// An empty list: nothing follows the arraylist start tag but its end tag.
			if (r.NodeType == XmlNodeType.EndElement)
			{
				// No items, so exit
				r.ReadEndElement();

				return;
			}

			// Items
			while (r.LocalName == "item" && r.NodeType == XmlNodeType.Element)
			{
				// Get type: items are atomic values (string, int, decimal, bool, datetime etc)
				string strType = r.GetAttribute("type");
				// Because throwOnError is true, a type name that cannot be loaded throws here
				// rather than giving null.
				System.Type type = System.Type.GetType(strType, true);
				// Only primitives such as bool, int and double, plus string, decimal and DateTime,
				// get past this check. A Version, as the tests show, raises
				// UnsuitableTypeException, which XmlSerializer reports wrapped in an
				// InvalidOperationException.
				if (!type.IsPrimitive && type != typeof(string) && type != typeof(decimal) && type != typeof(DateTime))
				{
					throw new UnsuitableTypeException(strType);
				}

				// Move to value
				XmlSerializer ser = new XmlSerializer(type);
				// Consumes the item start tag and leaves the reader on the value element, e.g.
				// <decimal>44.552</decimal>.
				r.ReadStartElement();
				
				object value = ser.Deserialize(r);
				if (value != null)
				{
					try
					{
						Add(value);
					}
					catch (Exception)
					{
					}
				}
					
				// Closes the item so that the loop condition sees the next item or the end of
				// arraylist.
				r.ReadEndElement();
			}

			// End of container
			r.ReadEndElement();

			// End of Hashtable
			r.ReadEndElement();
		}

		public void WriteXml(XmlWriter w)
		{
			w.WriteStartElement("arraylist", NS);
			
			foreach (object o in this)
			{
				// Begin item
				w.WriteStartElement("item");
				// The name is assembly-qualified so that Type.GetType in ReadXml can load the type
				// from any assembly.
				w.WriteAttributeString("type", o.GetType().AssemblyQualifiedName);
				
				// Write value
				XmlSerializer ser = new XmlSerializer(o.GetType());
				// Writes the value as its own element, named after the type, inside the item.
				ser.Serialize(w, o);
					
				// End item
				w.WriteEndElement();
			}

			// End container
			w.WriteEndElement();
		}
	}
}

/*
 * Tests the static XmlSerialisationHelper with NUnit. Each test drives an XmlTextReader or
 * XmlTextWriter over an in-memory string and checks the exact XML written or the values read back.
 * Reference resolution rests on a shared dictionary of ids to objects. RegisterObject fills it,
 * and GetObjectFromReference, ReadTypedObject and ReadObject look ids up in it. SetUp and TearDown
 * both clear that dictionary. Round-trip tests write a child under a 'root' element, then Read
 * twice to land on that child before calling the matching Read method. Two private
 * IXmlSerializable wrappers, which call the helper themselves, serve as payloads.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

using NUnit.Framework;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// Test fixture for XmlSerialisationHelper.
	/// </summary>
	[TestFixture]
	public class XmlSerialisationHelper_Test
	{
		/// <summary>
		/// Clearing before each test gives every test an empty dictionary.
		/// GetObjectFromReference_ObjectNotFound relies on this, because other tests register the
		/// same id 98734 it looks up.
		/// </summary>
		[SetUp]
		public void SetUp()
		{
			XmlSerialisationHelper.ClearThreadLocalDictionary();
		}

		/// <summary>
		/// Clearing again afterwards means the objects a test registers do not outlive that test.
		/// </summary>
		[TearDown]
		public void TearDown()
		{
			XmlSerialisationHelper.ClearThreadLocalDictionary();
		}

		[Test]
		public void IsReference()
		{
			// The ref attribute marks the element as a pointer to another object. Nothing is
			// registered under 3398 here, so IsReference only inspects the attribute and does not
			// resolve the id.
			string xml = "<elementName ref=\"3398\" />";

			// An XmlTextReader over a StringReader lets each test parse a literal document without
			// touching the file system.
			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			// The first Read moves from the start of the document onto elementName, which is where
			// the attribute methods expect the reader to sit.
			reader.Read();

			Assert.IsTrue(XmlSerialisationHelper.IsReference(reader));
		}


		[Test]
		public void IsReferenceDoesNotMoveReader()
		{
			// The element has a child so that a moved reader would show up: from elementName, one
			// Read has to land on innerElement.
			string xml = "<elementName ref=\"3398\" ><innerElement name=\"Wig\"/></elementName>";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.IsTrue(XmlSerialisationHelper.IsReference(reader));

			// If IsReference had consumed the element or read beyond it, this Read would reach
			// some later node and the name check below would fail.
			reader.Read();

			Assert.AreEqual("innerElement", reader.Name);
		}

		[Test]
		public void WriteReferenceAttribute()
		{
			// A StringWriter collects the XmlTextWriter output, so the exact text can be compared
			// as one string.
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			// The id is written as decimal text in an attribute named ref, the same name
			// IsReference and GetObjectFromReference look for.
			XmlSerialisationHelper.WriteReferenceAttribute(writer, 10);

			writer.WriteEndElement();

			// The writer closes an element that has no content as a self-closing tag with a space
			// before the slash, and the expected text matches that form.
			Assert.AreEqual("<elementName ref=\"10\" />", stringWriter.ToString());
		}

		[Test]
		public void ReadTypedReference()
		{
			// Two objects are registered under different ids and read back in document order. Each
			// ReadTypedObject call must resolve its own ref and leave the reader ready for the
			// next element.
			SerializableStringWrapper wrapper = new SerializableStringWrapper("wig");

			int wrapperId = 98734;
			XmlSerialisationHelper.RegisterObject(wrapperId, wrapper);

			SerializableStringWrapper wrapper2 = new SerializableStringWrapper("wombat");

			int wrapper2Id = 11024;
			XmlSerialisationHelper.RegisterObject(wrapper2Id, wrapper2);

			string xml = "<rootElement><elementName ref=\"98734\" /><elementName ref=\"11024\" /></rootElement>";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			// rootElement
			reader.Read();
			// element
			reader.Read();

			// The second assert passes only if the first call moved the reader off the first
			// elementName onto the second. Read from the same position, it would return the first
			// wrapper again.
			Assert.AreEqual(wrapper, XmlSerialisationHelper.ReadTypedObject(reader));
			Assert.AreEqual(wrapper2, XmlSerialisationHelper.ReadTypedObject(reader));
		}

		[Test]
		public void GetObjectFromReference()
		{
			// A plain string is registered, so the dictionary is not limited to IXmlSerializable
			// objects.
			string myString = "wig";

			int myStringId = 98734;
			XmlSerialisationHelper.RegisterObject(myStringId, myString);

			string xml = "<elementName ref=\"98734\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// The text 98734 from the ref attribute is parsed and used as the lookup key, which
			// returns the registered string.
			Assert.AreEqual("wig", XmlSerialisationHelper.GetObjectFromReference(reader));
		}

		[Test]
		[ExpectedException(typeof(NotAReferenceException))]
		public void GetObjectFromReference_NotAReference()
		{
			// The element carries id and no ref, so it is not a pointer, and
			// NotAReferenceException is expected before any lookup.
			string xml = "<elementName id=\"98734\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			XmlSerialisationHelper.GetObjectFromReference(reader);
		}

		[Test]
		[ExpectedException(typeof(UnresolvableReferenceException))]
		public void GetObjectFromReference_NonIntegerReference()
		{
			// The ref text is not an integer. The expected failure is
			// UnresolvableReferenceException, not a FormatException from the parse.
			string xml = "<elementName ref=\"value\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			XmlSerialisationHelper.GetObjectFromReference(reader);
		}

		[Test]
		[ExpectedException(typeof(UnresolvableReferenceException))]
		public void GetObjectFromReference_ObjectNotFound()
		{
			// The ref is a valid integer, but SetUp emptied the dictionary, so the lookup of 98734
			// finds nothing. The same UnresolvableReferenceException is raised as for unparsable
			// text.
			string xml = "<elementName ref=\"98734\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			XmlSerialisationHelper.GetObjectFromReference(reader);
		}

		[Test]
		public void WriteIdAttribute()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			// The id attribute defines an object's number, and a later ref with the same number
			// points back to it.
			XmlSerialisationHelper.WriteIdAttribute(writer, 10);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName id=\"10\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteAttribute()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			// WriteAttribute writes the value text alone with no type marker.
			// WriteObjectAttribute, tested further down, adds a -t marker.
			XmlSerialisationHelper.WriteAttribute(writer, "attributeName", "value");

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName=\"value\" />", stringWriter.ToString());
		}

		[Test]
		public void ReadAttribute()
		{
			StringReader stringReader = new StringReader("<elementName attributeName=\"value\" />");
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			// With no mandatory flag, ReadAttribute returns the raw text of the named attribute.
			Assert.AreEqual("value", XmlSerialisationHelper.ReadAttribute(reader, "attributeName"));
		}

		/// <summary>
		/// Two named members are enough to show that the member name, not its number, is what gets
		/// written and read.
		/// </summary>
		private enum TestEnum
		{
			Item0 = 0,
			Item1 = 1
		}

		[Test]
		public void ReadEnumAttribute()
		{
			StringReader stringReader = new StringReader("<elementName enumAttribute=\"Item0\" />");
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			// The text Item0 is turned back into TestEnum.Item0 by its name.
			Assert.AreEqual(TestEnum.Item0, XmlSerialisationHelper.ReadEnumAttribute<TestEnum>(reader, "enumAttribute"));

			// The first reader is closed and a new one is built, because the second case needs a
			// fresh document that holds Item1.
			stringReader.Close();
			reader.Close();

			stringReader = new StringReader("<elementName enumAttribute=\"Item1\" />");
			reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(TestEnum.Item1, XmlSerialisationHelper.ReadEnumAttribute<TestEnum>(reader, "enumAttribute"));
		}

		[Test]
		public void WriteEnumAttribute()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteEnumAttribute(writer, "enum-attribute", TestEnum.Item1);

			writer.WriteEndElement();

			// The member is written as its name, Item1, not as the underlying 1. The dashed
			// attribute name shows that names are passed through exactly as given.
			Assert.AreEqual("<elementName enum-attribute=\"Item1\" />", stringWriter.ToString());
		}

		[Test]
		public void ReadMissingAttribute()
		{
			StringReader stringReader = new StringReader("<elementName attributeName=\"value\" />");
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			// With the mandatory flag false, a missing attribute gives null, not an exception.
			Assert.IsNull(XmlSerialisationHelper.ReadAttribute(reader, "anotherAttribute", false));
		}

		[Test]
		[ExpectedException(typeof(MandatoryAttributeNotFoundException))]
		public void ReadMandatoryAttribute()
		{
			StringReader stringReader = new StringReader("<elementName wrongAttributeName=\"value\" />");
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			// With the flag true, the same miss raises MandatoryAttributeNotFoundException. The
			// similarly named wrongAttributeName on the element does not count as a match.
			XmlSerialisationHelper.ReadAttribute(reader, "attributeName", true);
		}

		[Test]
		public void ReadIntegerAttribute()
		{
			StringReader stringReader = new StringReader("<elementName attributeName=\"100\" />");
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// The attribute text 100 parses to the int 100.
			Assert.AreEqual(100, XmlSerialisationHelper.ReadIntegerAttribute(reader, "attributeName"));
		}

		[Test]
		[ExpectedException(typeof(FormatException))]
		public void ReadIntegerAttribute_NotAnInteger()
		{
			StringReader stringReader = new StringReader("<elementName attributeName=\"value\" />");
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// Non-numeric text lets a plain FormatException through. The reference methods above
			// raise their own exception types instead.
			XmlSerialisationHelper.ReadIntegerAttribute(reader, "attributeName");
		}

		[Test]
		public void ReadUnsignedIntegerAttribute()
		{
			StringReader stringReader = new StringReader("<elementName attributeName=\"100\" />");
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// The text 100 reads back as the unsigned 100u.
			Assert.AreEqual(100u, XmlSerialisationHelper.ReadUnsignedIntegerAttribute(reader, "attributeName"));
		}

		[Test]
		[ExpectedException(typeof(FormatException))]
		public void ReadUnsignedIntegerAttribute_NotAnUnsignedInteger()
		{
			StringReader stringReader = new StringReader("<elementName attributeName=\"value\" />");
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// Text that is not a number fails the same way as the signed version, with
			// FormatException.
			XmlSerialisationHelper.ReadUnsignedIntegerAttribute(reader, "attributeName");
		}

		[Test]
		[ExpectedException(typeof(OverflowException))]
		public void ReadUnsignedIntegerAttribute_NegativeInteger()
		{
			StringReader stringReader = new StringReader("<elementName attributeName=\"-100\" />");
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// The text -100 is well-formed but outside the unsigned range, so the expected
			// exception is OverflowException, not FormatException. Callers can tell the two
			// failure kinds apart.
			XmlSerialisationHelper.ReadUnsignedIntegerAttribute(reader, "attributeName");
		}

		[Test]
		public void ReadBooleanAttribute()
		{
			StringReader stringReader = new StringReader("<elementName attributeName=\"true\" />");
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// The literal true reads back as the boolean true.
			Assert.AreEqual(true, XmlSerialisationHelper.ReadBooleanAttribute(reader, "attributeName"));
		}

		[Test]
		[ExpectedException(typeof(FormatException))]
		public void ReadBooleanAttribute_NotABoolean()
		{
			StringReader stringReader = new StringReader("<elementName attributeName=\"wig\" />");
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// Text that is not a boolean literal raises FormatException.
			XmlSerialisationHelper.ReadBooleanAttribute(reader, "attributeName");
		}

		[Test]
		public void ReadIdAttribute()
		{
			StringReader stringReader = new StringReader("<elementName id=\"100\" />");
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// ReadIdAttribute takes no attribute name. It reads the attribute named id, the one
			// WriteIdAttribute writes, as an integer.
			Assert.AreEqual(100, XmlSerialisationHelper.ReadIdAttribute(reader));
		}

		[Test]
		public void DictionaryContainsObject()
		{
			int intId = 123786;
			// Only 123786 is registered, so 1133 must report false. This shows the check is by id,
			// not by whether the dictionary holds anything at all.
			XmlSerialisationHelper.RegisterObject(intId, "wig");

			Assert.IsTrue(XmlSerialisationHelper.DictionaryContainsObject(intId));
			Assert.IsFalse(XmlSerialisationHelper.DictionaryContainsObject(1133));
		}

		[Test]
		public void ClearThreadLocalDictionary()
		{
			int intId = 123786;
			XmlSerialisationHelper.RegisterObject(intId, "wig");

			Assert.IsTrue(XmlSerialisationHelper.DictionaryContainsObject(intId));

			// After the clear, the id that was present a moment ago reports false, so no
			// registration survives a clear.
			XmlSerialisationHelper.ClearThreadLocalDictionary();

			Assert.IsFalse(XmlSerialisationHelper.DictionaryContainsObject(intId));
		}

		[Test]
		public void ReadObject_IsReference()
		{
			// XmlSerializableImpl does not override Equals, so AreEqual below needs the very
			// instance that was registered. ReadObject must therefore resolve the ref before it
			// constructs anything.
			XmlSerializableImpl serializable = new XmlSerializableImpl();

			int serializableId = 98734;
			XmlSerialisationHelper.RegisterObject(serializableId, serializable);

			string xml = "<elementName ref=\"98734\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			Assert.AreEqual(serializable, XmlSerialisationHelper.ReadObject(reader, typeof(XmlSerializableImpl)));
		}

		[Test]
		public void ReadObject_NotReference()
		{
			string xml = "<elementName blah=\"value\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// With no ref attribute, the helper creates an instance of the requested type and
			// calls its ReadXml, which sets the flag checked below.
			XmlSerializableImpl impl = (XmlSerializableImpl) XmlSerialisationHelper.ReadObject(reader, typeof(XmlSerializableImpl));

			Assert.IsTrue(impl._readXmlCalled);
		}

		[Test]
		[ExpectedException(typeof(MissingDefaultConstructorException))]
		public void ReadObject_NoDefaultConstructor()
		{
			string xml = "<elementName blah=\"value\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// This type's only constructor takes a string, so there is no parameterless
			// constructor to create it with, and MissingDefaultConstructorException is expected.
			// The Assert.Fail in that constructor makes any call to it fail the test.
			XmlSerialisationHelper.ReadObject(reader, typeof(XmlSerializableImplNoDefaultConstructor));
		}

		[Test]
		[ExpectedException(typeof(ArgumentException))]
		public void ReadObject_NotIXmlSerializable()
		{
			string xml = "<elementName blah=\"value\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			// string does not implement IXmlSerializable, so the requested type is rejected with
			// ArgumentException.
			XmlSerialisationHelper.ReadObject(reader, typeof(string));
		}

		/// <summary>
		/// Minimal payload for ReadObject. ReadXml only records that it ran, and WriteXml fails the
		/// test if anything writes this object. It keeps reference equality because it overrides no
		/// Equals.
		/// </summary>
		private class XmlSerializableImpl : IXmlSerializable
		{
			/// <summary>
			/// Public so the test can check afterwards that ReadObject deserialised through
			/// ReadXml.
			/// </summary>
			public bool _readXmlCalled = false;

			public XmlSchema GetSchema()
			{
				return null;
			}

			public void ReadXml(XmlReader reader)
			{
				_readXmlCalled = true;
			}

			public void WriteXml(XmlWriter writer)
			{
				Assert.Fail("This method should not have been called");
			}
		}

		/// <summary>
		/// Has no parameterless constructor, and every member calls Assert.Fail, so reaching any of
		/// them fails the test.
		/// </summary>
		private class XmlSerializableImplNoDefaultConstructor : IXmlSerializable
		{
			public XmlSerializableImplNoDefaultConstructor(string wig)
			{
				Assert.Fail("This method should not have been called: " + wig);
			}

			public XmlSchema GetSchema()
			{
				return null;
			}

			public void ReadXml(XmlReader reader)
			{
				Assert.Fail("This method should not have been called");
			}

			public void WriteXml(XmlWriter writer)
			{
				Assert.Fail("This method should not have been called");
			}
		}

		[Test]
		public void WriteTypeAttribute()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			// This fixture's own type gives a full name that the expected text can spell out. The
			// attribute name wigType is used exactly as given.
			XmlSerialisationHelper.WriteTypeAttribute(writer, "wigType", typeof(XmlSerialisationHelper_Test));

			writer.WriteEndElement();

			// The attribute holds the type's full name followed by its assembly name, without
			// version or key details.
			// The tests now build into their own assembly, so its name is read, not written in.
			Assert.AreEqual("<elementName wigType=\"LansaRio.Common.Util.Io.XmlSerialisationHelper_Test, " + typeof(XmlSerialisationHelper_Test).Assembly.GetName().Name + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteReadGenericTypedObject()
		{
			// Round trip through WriteTypedObject and the generic ReadTypedObject, with the object
			// stored in a child element named o inside root.
			SerializableStringWrapper wrapper = new SerializableStringWrapper("Wig");

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			// The typed object goes out as an element named o, so reading has to start on o and
			// not on root.
			XmlSerialisationHelper.WriteTypedObject(writer, wrapper, "o");

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised object.
			reader.Read();
			// The first Read reaches root and this second one reaches o, which is where
			// ReadTypedObject expects to start.
			reader.Read();

			SerializableStringWrapper readWrapper = XmlSerialisationHelper.ReadTypedObject<SerializableStringWrapper>(reader);

			// The comparison goes through ToString, which includes the wrapped text, so a lost or
			// altered string shows up in the assert message.
			Assert.AreEqual(wrapper.ToString(), readWrapper.ToString());
		}

		[Test]
		[ExpectedException(typeof(NullArgumentException))]
		public void WriteTypedObjectWithNull()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			// A null object is rejected with NullArgumentException. No element has been opened on
			// the writer, so nothing depends on partial output.
			XmlSerialisationHelper.WriteTypedObject(writer, null, "o");
		}

		[Test]
		public void ReadTypedObject()
        {
		    // actualType holds the assembly-qualified name, which identifies even this private
		    // nested type. The assert checks that an object of exactly that type was created.
		    string xml = "<elementName actualType=\"" + typeof(XmlSerializableImpl).AssemblyQualifiedName + "\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			Assert.AreEqual(typeof(XmlSerializableImpl), XmlSerialisationHelper.ReadTypedObject(reader).GetType());
		}

		[Test]
		[ExpectedException(typeof(UnrecognisedTypeException))]
		public void ReadTypedObject_UnknownType()
		{
			// A name that matches no type raises UnrecognisedTypeException inside ReadTypedObject,
			// so the trailing GetType call is never reached.
			string xml = "<elementName actualType=\"UnknownType\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);
			reader.Read();

			XmlSerialisationHelper.ReadTypedObject(reader).GetType();
		}

		[Test]
		public void ReadPastAttributes_EmptyElementWithoutAttribute()
		{
			// ReadPastAttributes starts on an empty element that has no attributes.
			string xml = "<rootElement><firstElement /><secondElement attributeName=\"value\" /></rootElement>";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();
			// firstElement
			reader.Read();

			Assert.AreEqual("firstElement", reader.Name);

			// From an empty element the method moves past it, ending on the next sibling.
			XmlSerialisationHelper.ReadPastAttributes(reader);

			Assert.AreEqual("secondElement", reader.Name);
		}

		[Test]
		public void ReadPastAttributes_EmptyElementWithAttribute()
        {
		    // The same case with attributes on the empty element still ends on the next sibling,
		    // so attributes do not change where the method stops.
		    string xml = "<rootElement><firstElement attributeName=\"value\" /><secondElement attributeName=\"value\" /></rootElement>";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();
			// firstElement
			reader.Read();

			Assert.AreEqual("firstElement", reader.Name);

			XmlSerialisationHelper.ReadPastAttributes(reader);

			Assert.AreEqual("secondElement", reader.Name);
		}

		[Test]
		public void ReadPastAttributes_ElementWithAttributeContainingEmptyElementWithoutAttribute()
		{
			// For an element with content, ReadPastAttributes stops at its first child and does
			// not skip the whole subtree. That is what lets a ReadXml go on to read nested
			// elements.
			string xml = "<rootElement><firstElement attributeName=\"value\" ><innerElement /></firstElement><secondElement attributeName=\"value\" /></rootElement>";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();
			// firstElement
			reader.Read();

			Assert.AreEqual("firstElement", reader.Name);

			XmlSerialisationHelper.ReadPastAttributes(reader);

			Assert.AreEqual("innerElement", reader.Name);
		}

		[Test]
		public void ReadPastAttributes_ElementWithAttributeContainingEmptyElementWithAttribute()
        {
		    // Three calls trace the path. The first goes from firstElement to its child. The
		    // second goes from the empty child to the parent's end tag. The third, on that end
		    // tag, leaves the reader where it is.
		    string xml = "<rootElement><firstElement attributeName=\"value\" ><innerElement attributeName=\"value\" /></firstElement><secondElement attributeName=\"value\" /></rootElement>";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();
			// firstElement
			reader.Read();

			Assert.AreEqual("firstElement", reader.Name);

			XmlSerialisationHelper.ReadPastAttributes(reader);

			Assert.AreEqual("innerElement", reader.Name);

			XmlSerialisationHelper.ReadPastAttributes(reader);

			Assert.AreEqual("firstElement", reader.Name);
			Assert.IsTrue(reader.NodeType == XmlNodeType.EndElement);

			// On an EndElement the method does not advance, so a repeated call there changes
			// nothing. Only the caller's own Read moves past the end tag.
			XmlSerialisationHelper.ReadPastAttributes(reader);

			Assert.AreEqual("firstElement", reader.Name);
			Assert.IsTrue(reader.NodeType == XmlNodeType.EndElement);
		}

		[Test]
		public void ThreadLocalDictionaryReallyIsThreadLocal()
		{
		}

		[Test]
		public void WriteObjectAttribute_NullValue()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			// A null value writes nothing, not even the -t marker, so the element stays empty.
			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", null);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_String()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			// Each value becomes two attributes. The name with -t appended holds the short type
			// name, here String, and comes first. The plain name holds the value text.
			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", "value");

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"String\" attributeName=\"value\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_Int()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			// An int gets the marker Int32 and its decimal text, 12.
			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", 12);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"Int32\" attributeName=\"12\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_Date()
        {
		    // The value is midnight on 7 June 1971. Its text in the expected output is 06/07/1971
		    // 00:00:00, month first, with the marker DateTime.
		    DateTime dateTime = new DateTime(1971, 6, 7);

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", dateTime);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"DateTime\" attributeName=\"06/07/1971 00:00:00\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_Other()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			// A decimal is marked Decimal, and its text 144.65 keeps the fractional digits
			// exactly.
			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", 144.65M);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"Decimal\" attributeName=\"144.65\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_Byte()
		{
		    // byte.MaxValue, 255, is used, and the expected value text is built from the same
		    // variable's string form, so only the marker Byte is written out literally.
		    byte value = 255;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"Byte\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_SByte()
		{
		    // The signed byte uses its top value, 127, and the marker SByte, which keeps it
		    // distinct from Byte.
		    sbyte value = 127;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"SByte\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_Int16()
		{
		    // The Int16 case uses short.MaxValue so the largest value must survive the round trip
		    // as text.
		    short value = short.MaxValue;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"Int16\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_UInt16()
		{
		    // ushort.MaxValue is above short's range, so the marker UInt16 is what lets the read
		    // side keep it.
		    ushort value = ushort.MaxValue;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"UInt16\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_UInt32()
		{
		    // The UInt32 case uses uint.MaxValue, which is larger than int can hold.
		    uint value = uint.MaxValue;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"UInt32\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_Int64()
		{
		    // The Int64 case uses long.MaxValue, which only 64-bit types can hold.
		    long value = long.MaxValue;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"Int64\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_UInt64()
		{
		    // ulong.MaxValue is beyond long's range, and the marker UInt64 records the unsigned
		    // type.
		    ulong value = ulong.MaxValue;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"UInt64\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_Double()
		{
		    // The expected text comes from the double's own string conversion, so the test checks
		    // that the helper writes the same form.
		    double value = double.MaxValue;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"Double\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_Single()
		{
		    // A float is marked Single, the framework name, not the C# keyword float.
		    float value = Single.MaxValue;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"Single\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_Char()
		{
		    // char.MaxValue, U+FFFF, appears in the expected output as the character reference
		    // &#xFFFF;, not as a raw character.
		    char value = char.MaxValue;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"Char\" attributeName=\"&#xFFFF;\" />", stringWriter.ToString());
		}

		[Test]
		public void WriteObjectAttribute_DbNull()
		{
		    // DBNull.Value converts to an empty string, so the value attribute is empty and only
		    // the DBNull marker records what it was.
		    DBNull value = DBNull.Value;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("elementName");

			XmlSerialisationHelper.WriteObjectAttribute(writer, "attributeName", value);

			writer.WriteEndElement();

			Assert.AreEqual("<elementName attributeName-t=\"DBNull\" attributeName=\"" + value + "\" />", stringWriter.ToString());
		}

		[Test]
		public void ReadObjectAttribute_String()
		{
		    // ReadObjectAttribute reads the -t marker first to choose the type, then converts the
		    // plain attribute's text. A String marker returns the text as it is.
		    string xml = "<elementName attributeName-t=\"String\" attributeName=\"value\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual("value", XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_Null()
		{
		    // With neither attribute present the result is null, which matches what a null write
		    // produces.
		    string xml = "<elementName />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.IsNull(XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_Int()
		{
		    string xml = "<elementName attributeName-t=\"Int32\" attributeName=\"12\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			// The Int32 marker turns the text 12 back into the number 12.
			Assert.AreEqual(12, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_DateTime()
        {
		    // This is the same text the write test produces, and it parses back to a DateTime
		    // equal to 7 June 1971 at midnight.
		    string xml = "<elementName attributeName-t=\"DateTime\" attributeName=\"06/07/1971 00:00:00\" />";

			DateTime dateTime = new DateTime(1971, 6, 7);

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(dateTime, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_Other()
		{
		    string xml = "<elementName attributeName-t=\"Decimal\" attributeName=\"144.65\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(144.65M, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_Byte()
		{
		    // Each read test builds its XML from the value's own text, so only the marker decides
		    // how the text is parsed.
		    byte value = byte.MaxValue;
		    string xml = "<elementName attributeName-t=\"Byte\" attributeName=\"" + value + "\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(value, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_SByte()
		{
		    // The top sbyte value, 127, has to come back under the SByte marker.
		    sbyte value = sbyte.MaxValue;
		    string xml = "<elementName attributeName-t=\"SByte\" attributeName=\"" + value + "\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(value, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_Int16()
		{
		    // The short maximum, 32767, has to come back under the Int16 marker.
		    short value = short.MaxValue;
		    string xml = "<elementName attributeName-t=\"Int16\" attributeName=\"" + value + "\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(value, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_UInt16()
		{
		    // The ushort maximum is too large for short, so it reads back correctly only if UInt16
		    // selects an unsigned parse.
		    ushort value = ushort.MaxValue;
		    string xml = "<elementName attributeName-t=\"UInt16\" attributeName=\"" + value + "\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(value, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_UInt32()
		{
		    // The uint maximum is too large for int, so it reads back correctly only if UInt32
		    // selects an unsigned 32-bit parse.
		    uint value = uint.MaxValue;
		    string xml = "<elementName attributeName-t=\"UInt32\" attributeName=\"" + value + "\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(value, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_Int64()
		{
		    // The long maximum has to come back under the Int64 marker.
		    long value = long.MaxValue;
		    string xml = "<elementName attributeName-t=\"Int64\" attributeName=\"" + value + "\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(value, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_UInt64()
		{
		    // The ulong maximum is beyond long's range, so it reads back correctly only if UInt64
		    // selects an unsigned 64-bit parse.
		    ulong value = ulong.MaxValue;
		    string xml = "<elementName attributeName-t=\"UInt64\" attributeName=\"" + value + "\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(value, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_Char()
		{
		    char value = char.MaxValue;
		    // The character reference in the attribute has to come back as char.MaxValue, so the
		    // write and read tests agree on this form.
		    string xml = "<elementName attributeName-t=\"Char\" attributeName=\"&#xFFFF;\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(value, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		public void ReadObjectAttribute_DbNull()
		{
		    DBNull value = DBNull.Value;
		    // The empty value text under the DBNull marker has to yield DBNull.Value, the single
		    // shared instance, so AreEqual matches.
		    string xml = "<elementName attributeName-t=\"DBNull\" attributeName=\"" + value + "\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			Assert.AreEqual(value, XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName"));
		}

		[Test]
		[ExpectedException(typeof(UnsupportedObjectTypeException))]
		public void ReadObjectAttribute_UnsupportedType()
		{
			// A marker that names no handled type raises UnsupportedObjectTypeException, and the
			// value text is not returned.
			string xml = "<elementName attributeName-t=\"SomeUnknownType\" attributeName=\"blah blah blah\" />";

			StringReader stringReader = new StringReader(xml);
			XmlReader reader = new XmlTextReader(stringReader);

			reader.Read();

			XmlSerialisationHelper.ReadObjectAttribute(reader, "attributeName");
		}
		
		[Test]
		public void WriteObjectsAsBytes()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			// An int, a string, a bool and a decimal are written together into one element, named
			// by the second argument, that carries a data attribute.
			object[] values = new object[]
								{
									0,
									"str",
									true,
									44.552M
								};

			XmlSerialisationHelper.WriteObjectsAsBytes(writer, "elementName", values);

			// The whole expected string is compared, so any change in how the values are encoded
			// breaks this test even if reading them back still works.
			Assert.AreEqual("<elementName data=\"0001000000FFFFFFFF010000000000000010010000000400000008080000000006020000000373747208010108050634342E3535320B00000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000000\" />", stringWriter.ToString());
		}

		[Test]
		public void ReadAndWriteObjectsAsBytes()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			object[] values = new object[]
								{
									0,
									"str",
									true,
									44.552M
								};

			XmlSerialisationHelper.WriteObjectsAsBytes(writer, "elementName", values);

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Move to start element
			reader.Read();

			// The method is called while the reader is on the element written above and returns
			// the values as an array.
			object[] retArray = XmlSerialisationHelper.ReadObjectsAsBytes(reader, "elementName");

			Assert.AreEqual(values.Length, retArray.Length);
			// The values are compared one by one in index order, so the order of the values has to
			// survive as well as the count.
			for (int i = 0; i < values.Length; i++)
			{
				Assert.AreEqual(values[i], retArray[i]);
			}
		}

		[Test]
		[ExpectedException(typeof(UnsupportedObjectTypeException))]
		public void ReadObjectsAsBytes_OtherType()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			// Only atomic values are read back: bytes naming any other type are refused.
			XmlSerialisationHelper.WriteObjectsAsBytes(writer, "elementName", new object[] { "str", new Version(1, 2) });

			XmlReader reader = new XmlTextReader(new StringReader(stringWriter.ToString()));
			reader.Read();

			// The expected exception is the same UnsupportedObjectTypeException that
			// ReadObjectAttribute raises for an unknown marker.
			XmlSerialisationHelper.ReadObjectsAsBytes(reader, "elementName");
		}

		[Test]
		public void ReadAndWriteObjectsAsBytes_Empty()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			// An empty array reads back with length zero, so an empty array is kept apart from the
			// null case further down.
			object[] values = new object[0];

			XmlSerialisationHelper.WriteObjectsAsBytes(writer, "elementName", values);

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Move to start element
			reader.Read();

			object[] retArray = XmlSerialisationHelper.ReadObjectsAsBytes(reader, "elementName");

			Assert.AreEqual(values.Length, retArray.Length);
			for (int i = 0; i < values.Length; i++)
			{
				Assert.AreEqual(values[i], retArray[i]);
			}
		}

		[Test]
		public void WriteObjectsAsBytes_Null()
		{
			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			object[] values = null;

			// A null array writes nothing at all, not even an empty element, so the output is the
			// empty string.
			XmlSerialisationHelper.WriteObjectsAsBytes(
				writer, 
				"elementName", 
				values);

			Assert.AreEqual("", stringWriter.ToString());
		}

		[Test]
		public void ReadObjectsAsBytes_Null()
		{
			// The input is empty and the reader is never advanced, so there is no element to read.
			// The result is null, which matches the null write.
			StringReader stringReader = new StringReader("");
			XmlReader reader = new XmlTextReader(stringReader);

			object[] retArray = XmlSerialisationHelper.ReadObjectsAsBytes(
				reader, 
				"elementName");

			Assert.IsNull(retArray);
		}

		[Test]
		public void ReadWriteTypedCollection()
		{
			// The ArrayList mixes both wrapper classes, so the type has to be recorded per element
			// for each one to come back as its own class.
			IList list = new ArrayList();
			list.Add(new SerializableStringWrapper("Wig"));
			list.Add(new SerializableIntWrapper(46782));
			list.Add(new SerializableStringWrapper("Hair"));

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			XmlSerialisationHelper.WriteTypedCollection(writer, "list", list);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised array.
			reader.Read();
			reader.Read();

			ICollection readList = new ArrayList();
			// The non-generic overload takes an ICollection by ref, here starting as an empty
			// ArrayList, and its count is checked afterwards.
			XmlSerialisationHelper.ReadTypedCollection(reader, "list", ref readList);

			Assert.AreEqual(list.Count, readList.Count, "Incorrect number of elements read");
			// The read elements are new instances, so matching cannot be by identity and depends
			// on the value equality the wrappers define.
			Assert.IsTrue(EqualsHelper.Equals(list, readList), "Lists do not contain the same elements");
		}

		[Test]
		public void ReadWriteGenericTypedCollection()
		{
			// Same data as the previous test, but through the generic overloads, with the element
			// type given as IXmlSerializable.
			IList<IXmlSerializable> list = new List<IXmlSerializable>();
			list.Add(new SerializableStringWrapper("Wig"));
			list.Add(new SerializableIntWrapper(46782));
			list.Add(new SerializableStringWrapper("Hair"));

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			XmlSerialisationHelper.WriteTypedCollection(writer, "list", list);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised array.
			reader.Read();
			reader.Read();

			List<IXmlSerializable> readList;
			// Through out, the generic overload always assigns the list, so readList needs no
			// starting value.
			XmlSerialisationHelper.ReadTypedCollection(reader, "list", out readList);

			Assert.AreEqual(list.Count, readList.Count, "Incorrect number of elements read");
			Assert.IsTrue(EqualsHelper.Equals((ICollection) list, (ICollection) readList), "Lists do not contain the same elements");
		}

		[Test]
		public void WriteReadGenericDictionary()
		{
			// The keys are wrappers that override Equals and GetHashCode. The read dictionary
			// holds new key instances, yet it can still be searched with the original keys.
			IDictionary<SerializableStringWrapper, SerializableIntWrapper> dictionary = new Dictionary<SerializableStringWrapper, SerializableIntWrapper>();
			dictionary.Add(new SerializableStringWrapper("One"), new SerializableIntWrapper(1));
			dictionary.Add(new SerializableStringWrapper("Two"), new SerializableIntWrapper(2));
			// One entry maps to null, so the written form has to represent a missing value and
			// still read the entries that follow it.
			dictionary.Add(new SerializableStringWrapper("Three"), null);
			dictionary.Add(new SerializableStringWrapper("Five"), new SerializableIntWrapper(5));

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			XmlSerialisationHelper.WriteDictionary(writer, "d", dictionary);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised dictionary.
			reader.Read();
			reader.Read();

			Dictionary<SerializableStringWrapper, SerializableIntWrapper> read;
			XmlSerialisationHelper.ReadDictionary(reader, "d", out read);

			Assert.AreEqual(dictionary.Count, read.Count, "Incorrect number of elements read");

			foreach (SerializableStringWrapper key in dictionary.Keys)
			{
				Assert.IsTrue(read.ContainsKey(key), "Key " + key + " was not found");
				// For the key Three, AreEqual expects null back, so a null value must not be
				// dropped or replaced.
				Assert.AreEqual(dictionary[key], read[key], "Values for key " + key + " were not equal");
			}
		}

		[Test]
		public void WriteReadUntypedDictionary()
		{
			// Kept in insertion order, so the entry with no value is followed by another entry.
			IDictionary dictionary = new LinkedDictionary();
			dictionary.Add("One", new SerializableIntWrapper(1));
			dictionary.Add("Three", null);
			dictionary.Add("Five", new SerializableIntWrapper(5));

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			XmlSerialisationHelper.WriteDictionary(writer, "d", dictionary);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised dictionary.
			reader.Read();
			reader.Read();

			IDictionary read = null;
			// The types are passed as the wrapper type, then string, which for this dictionary are
			// the value and key types. read starts as null, so the helper creates the dictionary
			// before the count is checked.
			XmlSerialisationHelper.ReadDictionary(reader, "d", typeof(SerializableIntWrapper), typeof(string), ref read);

			Assert.AreEqual(dictionary.Count, read.Count, "Incorrect number of elements read");
			foreach (string key in dictionary.Keys)
			{
				Assert.IsTrue(read.Contains(key), "Key " + key + " was not found");
				Assert.AreEqual(dictionary[key], read[key], "Values for key " + key + " were not equal");
			}
		}

		[Test]
		public void WriteReadGenericDictionaryWithStringKeys()
		{
			Dictionary<string, SerializableIntWrapper> dictionary = new Dictionary<string, SerializableIntWrapper>();
			dictionary.Add("One", new SerializableIntWrapper(1));
			dictionary.Add("Two", new SerializableIntWrapper(2));
			dictionary.Add("Three", null);
			dictionary.Add("Five", new SerializableIntWrapper(5));

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			// The type argument names only the value type. Keys are plain strings, which this
			// overload handles without a serialisable key type.
			XmlSerialisationHelper.WriteDictionary<SerializableIntWrapper>(writer, "d", dictionary);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised dictionary.
			reader.Read();
			reader.Read();

			Dictionary<string, SerializableIntWrapper> read;
			XmlSerialisationHelper.ReadDictionary<SerializableIntWrapper>(reader, "d", out read);

			Assert.AreEqual(dictionary.Count, read.Count, "Incorrect number of elements read");

			foreach (string key in dictionary.Keys)
			{
				Assert.IsTrue(read.ContainsKey(key), "Key " + key + " was not found");
				Assert.AreEqual(dictionary[key], read[key], "Values for key " + key + " were not equal");
			}
		}

		[Test]
		public void WriteReadGenericList()
		{
			List<SerializableStringWrapper> list = new List<SerializableStringWrapper>();
			list.Add(new SerializableStringWrapper("Bob"));
			list.Add(new SerializableStringWrapper("Reginald"));
			list.Add(new SerializableStringWrapper("Phil"));

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			// WriteCollection is used for a list of one class. ReadCollection takes that class
			// from the List type argument of its out parameter.
			XmlSerialisationHelper.WriteCollection(writer, "list", list);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised list.
			reader.Read();
			reader.Read();

			List<SerializableStringWrapper> readList;
			XmlSerialisationHelper.ReadCollection(reader, "list", out readList);

			Assert.AreEqual(list.Count, readList.Count, "Incorrect number of elements read");
			Assert.IsTrue(EqualsHelper.Equals((ICollection) list, (ICollection) readList), "Lists do not contain the same elements");
		}

		[Test]
		public void WriteReadGenericListOfStrings()
		{
			List<string> list = new List<string>();
			list.Add("Bob");
			list.Add("Reginald");
			list.Add("Phil");

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			// Strings do not implement IXmlSerializable, so they go through their own pair of
			// write and read methods.
			XmlSerialisationHelper.WriteStringCollection(writer, "list", list);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised list.
			reader.Read();
			reader.Read();

			List<string> readList;
			XmlSerialisationHelper.ReadStringCollection(reader, "list", out readList);

			Assert.AreEqual(list.Count, readList.Count, "Incorrect number of elements read");
			Assert.IsTrue(EqualsHelper.Equals((ICollection) list, (ICollection) readList), "Lists do not contain the same elements");
		}

		[Test]
		public void WriteReadTypedDictionary()
		{
			// Keys and values each have their type recorded per entry. That lets keys of two
			// classes share one dictionary and lets each value be of a different class from its
			// key.
			Dictionary<IXmlSerializable, IXmlSerializable> dictionary = new Dictionary<IXmlSerializable, IXmlSerializable>();
			dictionary.Add(new SerializableStringWrapper("One"), new SerializableIntWrapper(1));
			dictionary.Add(new SerializableIntWrapper(2), new SerializableStringWrapper("Two"));
			dictionary.Add(new SerializableStringWrapper("Three"), new SerializableStringWrapper("Three"));

			// A null value among typed entries checks that a missing value is carried together
			// with its key.
			dictionary.Add(new SerializableStringWrapper("Four"), null);

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			XmlSerialisationHelper.WriteTypedDictionary(writer, "d", dictionary);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised dictionary.
			reader.Read();
			reader.Read();

			Dictionary<IXmlSerializable, IXmlSerializable> read;
			XmlSerialisationHelper.ReadTypedDictionary(reader, "d", out read);

			Assert.AreEqual(dictionary.Count, read.Count, "Incorrect number of elements read");
			// The dictionaries are compared as a whole, keys and values together, after the counts
			// match.
			Assert.IsTrue(EqualsHelper.Equals((IDictionary) dictionary, (IDictionary) read), "Dictionaries do not contain the same elements");
		}

		[Test]
		public void ReadWriteBitArray_WithBits()
		{
			// The bits are true, false, true, with index 1 left at its default false. The round
			// trip must keep clear bits as well as set ones, and the length of three.
			bool[] newBits = new bool[3];
			newBits[0] = true;
			newBits[2] = true;
			BitArray bitArray = new BitArray(newBits);

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			XmlSerialisationHelper.WriteBitArray(writer, "ba", bitArray);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised list.
			reader.Read();
			reader.Read();

			BitArray read = null;
			XmlSerialisationHelper.ReadBitArray(reader, "ba", ref read);

			Assert.AreEqual(bitArray.Count, read.Count, "Incorrect number of bits read");
			Assert.IsTrue(EqualsHelper.Equals((ICollection) bitArray, (ICollection) read), "BitArray do not contain the same elements");
		}

		[Test]
		public void ReadWriteBitArray_Empty()
		{
			// A zero-length array must come back as an empty BitArray, not null, because
			// read.Count is used below.
			BitArray bitArray = new BitArray(0);

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			XmlSerialisationHelper.WriteBitArray(writer, "ba", bitArray);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised list.
			reader.Read();
			reader.Read();

			BitArray read = null;
			XmlSerialisationHelper.ReadBitArray(reader, "ba", ref read);

			Assert.AreEqual(bitArray.Count, read.Count, "Incorrect number of bits read");
			Assert.IsTrue(EqualsHelper.Equals((ICollection) bitArray, (ICollection) read), "BitArray do not contain the same elements");
		}

		[Test]
		public void ReadWriteBitArray_Null() 
		{    
			// Writing null and reading it back leaves read null, so null and empty stay distinct
			// for bit arrays as well.
			BitArray bitArray = null;

			StringWriter stringWriter = new StringWriter();
			XmlWriter writer = new XmlTextWriter(stringWriter);

			writer.WriteStartElement("root");

			XmlSerialisationHelper.WriteBitArray(writer, "ba", bitArray);

			writer.WriteEndElement();

			StringReader stringReader = new StringReader(stringWriter.ToString());
			XmlReader reader = new XmlTextReader(stringReader);

			// Go from 'root' to the element containing the serialised list.
			reader.Read();
			reader.Read();

			BitArray read = null;
			XmlSerialisationHelper.ReadBitArray(reader, "ba", ref read);

			Assert.IsNull(read);
		}
		
		/// <summary>
		/// Runs the object through an XmlSerializer built for its runtime type. For an
		/// IXmlSerializable that calls WriteXml to produce text and ReadXml on a new instance to
		/// parse it back. The text is printed first when writeToConsole is true.
		/// </summary>
		public static object SerialiseAndDeserialise(IXmlSerializable serializable, bool writeToConsole)
		{
			StringWriter writer = new StringWriter();
			XmlSerializer serializer = new XmlSerializer(serializable.GetType());

			serializer.Serialize(writer, serializable);

            if (writeToConsole)
            {
                Console.WriteLine(writer.ToString());
            }

			StringReader reader = new StringReader(writer.ToString());
			return serializer.Deserialize(reader);
		}

		/// <summary>
		/// The same round trip, but the serializer is built for the static type T, so
		/// deserialisation produces a T, which is cast back and returned.
		/// </summary>
		public static T SerialiseAndDeserialise<T>(T serializable, bool writeToConsole) where T : class, IXmlSerializable
		{
			StringWriter writer = new StringWriter();
			XmlSerializer serializer = new XmlSerializer(typeof(T));

			serializer.Serialize(writer, serializable);

			if (writeToConsole)
			{
				Console.WriteLine(writer.ToString());
			}

			StringReader reader = new StringReader(writer.ToString());
			return (T) serializer.Deserialize(reader);
		}

		/// <summary>
		/// Test payload whose ReadXml and WriteXml use the helper itself, keeping the string in an
		/// attribute named s. It defines value equality, so round-tripped copies equal their
		/// originals and can serve as dictionary keys.
		/// </summary>
		private class SerializableStringWrapper : IXmlSerializable
		{
			private string _stringToWrap;

			/// <summary>
			/// The helper and XmlSerializer need this parameterless constructor to create an
			/// instance before they call ReadXml.
			/// </summary>
			public SerializableStringWrapper()
			{
			}

			public SerializableStringWrapper(string stringToWrap)
			{
				_stringToWrap = stringToWrap;
			}

			public XmlSchema GetSchema()
			{
				return null;
			}

			public void ReadXml(XmlReader reader)
			{
				_stringToWrap = XmlSerialisationHelper.ReadAttribute(reader, "s");

				// Moving past the element after reading its attribute leaves the reader on the
				// next node, ready for the following collection item or dictionary entry.
				XmlSerialisationHelper.ReadPastAttributes(reader);
			}

			public void WriteXml(XmlWriter writer)
			{
				// Only the attribute is written here. The caller opens and closes the element
				// around WriteXml, as IXmlSerializable expects.
				XmlSerialisationHelper.WriteAttribute(writer, "s", _stringToWrap);
			}

			public override string ToString()
			{
				return "Wrapper: '" + _stringToWrap + "'";
			}

			public override bool Equals(object other)
			{
				// If the other object is the same instance, the method returns true at once.
				// Otherwise the type check means an int wrapper is never equal to a string
				// wrapper.
				if (other == this)
				{
					return true;
				}

				if (!(other is SerializableStringWrapper))
				{
					return false;
				}

				SerializableStringWrapper otherWrapper = (SerializableStringWrapper) other;

				// Both strings may be null when an instance was made with the parameterless
				// constructor and never read, and the comparison is passed to EqualsHelper.
				return EqualsHelper.Equals(_stringToWrap, otherWrapper._stringToWrap);
			}

			public override int GetHashCode()
			{
				// Starts from 101 and folds the string into the hash through EqualsHelper, so
				// wrappers holding equal strings get equal hash codes, as Dictionary needs for
				// keys.
				int hashCode = 101;

				EqualsHelper.HashCode(_stringToWrap, ref hashCode);

				return hashCode;
			}
		}

		/// <summary>
		/// The int counterpart of the string wrapper, storing its value in an attribute named i.
		/// Non-numeric text there fails through ReadIntegerAttribute.
		/// </summary>
		private class SerializableIntWrapper : IXmlSerializable
		{
			private int _intToWrap;

			/// <summary>
			/// Needed for the same reason as the string wrapper's parameterless constructor: the
			/// instance is created before ReadXml runs.
			/// </summary>
			public SerializableIntWrapper()
			{
			}

			public SerializableIntWrapper(int intToWrap)
			{
				_intToWrap = intToWrap;
			}

			public XmlSchema GetSchema()
			{
				return null;
			}

			public void ReadXml(XmlReader reader)
			{
				// The text of i is parsed to an int, so a malformed value stops the read with the
				// FormatException shown by the tests above.
				_intToWrap = XmlSerialisationHelper.ReadIntegerAttribute(reader, "i");

				XmlSerialisationHelper.ReadPastAttributes(reader);
			}

			public void WriteXml(XmlWriter writer)
			{
				// The int is handed to WriteAttribute, and the text it writes is what
				// ReadIntegerAttribute parses back.
				XmlSerialisationHelper.WriteAttribute(writer, "i", _intToWrap);
			}

			public override string ToString()
			{
				return "Wrapper: '" + _intToWrap + "'";
			}

			/// <summary>
			/// Same pattern as the string wrapper: the same instance is equal at once, another
			/// class never is, and otherwise the wrapped ints are compared.
			/// </summary>
			public override bool Equals(object other)
			{
				if (other == this)
				{
					return true;
				}

				if (!(other is SerializableIntWrapper))
				{
					return false;
				}

				SerializableIntWrapper otherWrapper = (SerializableIntWrapper) other;

				return EqualsHelper.Equals(_intToWrap, otherWrapper._intToWrap);
			}

			public override int GetHashCode()
			{
				// Starts from 101 and folds the int in, so wrappers holding equal ints hash alike
				// and work as dictionary keys.
				int hashCode = 101;

				EqualsHelper.HashCode(_intToWrap, ref hashCode);

				return hashCode;
			}
		}
    }
}

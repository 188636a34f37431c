/*
 * Tests that disposing an EndElementReader leaves the XmlReader on the parent's end tag, both when
 * the element it was created on has a child and when the element is self-closing.
 */
namespace LansaRio.Common.Util.Io {
  using System.IO;
  using System.Xml;
  using NUnit.Framework;

  [TestFixture]
  public class EndElementReader_Test {
    [Test]
    public void ReadsEndElementWhenNodeIsNotEmpty() {
      var xml = @"<root><innerElement><innerInnerElement /></innerElement></root>";
      var sr = new StringReader(xml);
      XmlReader reader = new XmlTextReader(sr);
      reader.Read();
      reader.ReadStartElement("root");

      Assert.AreEqual("innerElement", reader.Name, "Reader not on the correct node");

      // Created while the reader is on <innerElement>, which has a child. After the calls inside
      // the block, disposal is expected to leave the reader on the end tag of root.
      using (var er = new EndElementReader(reader)) {
	XmlSerialisationHelper.ReadPastAttributes(reader);
	XmlSerialisationHelper.ReadPastAttributes(reader);
      }

      Assert.AreEqual("root", reader.Name, "Reader not on the correct node");
      Assert.AreEqual(XmlNodeType.EndElement, reader.NodeType, "Reader not on the correct node");
    }

    [Test]
    public void DoesNotReadWhenNodeIsEmpty() {
      var xml = @"<root><innerElement/></root>";
      var sr = new StringReader(xml);
      XmlReader reader = new XmlTextReader(sr);
      reader.Read();
      reader.ReadStartElement("root");

      Assert.AreEqual("innerElement", reader.Name, "Reader not on the correct node");

      // A self-closing <innerElement/> has no separate end tag, and disposal here is expected to
      // leave the reader on the end tag of root.
      using (var er = new EndElementReader(reader)) {
	XmlSerialisationHelper.ReadPastAttributes(reader);
      }

      Assert.AreEqual("root", reader.Name, "Reader not on the correct node");
      Assert.AreEqual(XmlNodeType.EndElement, reader.NodeType, "Reader not on the correct node");
    }
  }
}

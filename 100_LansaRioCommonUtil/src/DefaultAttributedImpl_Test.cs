/*
 * Unit tests for DefaultAttributedImpl. They check that a new collection reports no attributes,
 * and that values set through SetAttribute or the indexer can be read back either way, with
 * SetAttribute returning the value it replaced.
 */
namespace LansaRio.Common.Util {
  using NUnit.Framework;

  [TestFixture]
  public class DefaultAttributedImpl_Test {
    [Test]
    public void testEmptyAttrs() {
      DefaultAttributedImpl attrs = new DefaultAttributedImpl();

      Assert.AreEqual(0, attrs.NumAttributes,
          "Incorrect number of attributes reported for new collection.");
      Assert.IsFalse(attrs.HasAttribute("Test"),
          "HasAttribute() incorrectly returned true.");
      Assert.IsFalse(attrs.HasAttributeValue(123),
          "HasAttributeValue() incorrectly returned true.");
      Assert.IsNull(attrs.GetAttribute("Test"),
          "GetAttribute() returned a non-null value.");
      Assert.IsNull(attrs["Test"],
          "a[] returned a non-null value.");
      // On an empty collection SetAttribute returns null because no earlier value existed for the
      // key.
      Assert.IsNull(attrs.SetAttribute("Test", 123),
          "SetAttribute() returned a non-null value.");
    }

    [Test]
    public void testAttributesValues() {
      DefaultAttributedImpl attrs = new DefaultAttributedImpl();
      Assert.IsNull(attrs.SetAttribute("Test1", "Val1"),
          "SetAttribute() returned a non-null value.");
      attrs["Test2"] = "Val2";

      Assert.AreEqual(2, attrs.NumAttributes,
          "Wrong numbers of attributes reported (1).");
      Assert.AreEqual("Val1", attrs["Test1"],
          "a['Test1] returned the wrong value.");
      Assert.AreEqual("Val2", attrs.GetAttribute("Test2"),
          "GetAttribute('Test2') return the wrong value.");

      // Overwriting an existing key returns its previous value ("Val1") and keeps the count at 2,
      // so a replacement never adds a second entry.
      Assert.AreEqual("Val1", attrs.SetAttribute("Test1", "xxx"),
          "SetAttribute('Test1', 'xxx') returned the wrong value.");
      Assert.AreEqual(2, attrs.NumAttributes,
          "Wrong numbers of attributes reported (2).");

      Assert.AreEqual("xxx", attrs.SetAttribute("Test1", "Val1"),
          "SetAttribute('Test1', 'Val1') returned the wrong value.");
      Assert.AreEqual(2, attrs.NumAttributes,
          "Wrong numbers of attributes reported (3).");

      // Reading a missing key returns null, and the count check that follows shows the lookup
      // creates no entry.
      Assert.IsNull(attrs.GetAttribute("Test3"),
          "GetAttribute('Test3') returned the wrong value.");
      Assert.AreEqual(2, attrs.NumAttributes,
          "Wrong numbers of attributes reported (4).");
    }
  }
}

/*
 * Exercises ArgumentHelper's checks. Each test makes one call and, through ExpectedException,
 * names the exception that call must throw. Tests without that attribute pass only if the call
 * returns normally. The cases cover null, empty and blank strings, null and empty collections, and
 * a collection holding a null element.
 */
using NUnit.Framework;
 
namespace LansaRio.Common.Util.Error
{
	/// <summary>
	/// Description of ArgumentHelper_Test.
	/// </summary>
	[TestFixture] 
	public class ArgumentHelper_Test
	{
		[ExpectedException(typeof(NullArgumentException))]
		[Test]
		public void TestCheckNotNull_NullArgument()
		{
			ArgumentHelper.CheckNotNull("argument", null);
		}
		[Test]
		public void TestCheckNotNull_NotNullArgument()
		{
			ArgumentHelper.CheckNotNull("argument", "wig");
		}
		[ExpectedException(typeof(NullArgumentException))]
		[Test]
		public void TestCheckNotEmpty_NullArgument()
		{
			// The cast to string picks the string overload of CheckNotEmpty, and null gives
			// NullArgumentException rather than the empty-string exception.
			ArgumentHelper.CheckNotEmpty("argument", (string)null);
		}
		
		[Test]
		[ExpectedException(typeof(NullArgumentException))]
		public void TestCheckNotEmpty_NullCollection()
		{
			// The cast to ICollection picks the collection overload, which also reports null with
			// NullArgumentException.
			ArgumentHelper.CheckNotEmpty("argument", (System.Collections.ICollection)(null));
		}
		
		[ExpectedException(typeof(EmptyCollectionArgumentException))]
		[Test]
		public void TestCheckNotEmpty_EmptyCollectionArgument()
		{
			ArgumentHelper.CheckNotEmpty("argument", CollectionUtils.EMPTY_LIST);
		}
		
		[ExpectedException(typeof(NullCollectionElementException))]
		[Test]
		public void TestCheckNotEmpty_NullCollectionElement()
		{
			// A new object array of length one holds a single null, which is enough to trigger the
			// element check.
			object [] collection = new object[1];
			ArgumentHelper.CheckForNullElements("argument", collection) ;			
		}
		
		
		
		[Test]
		[ExpectedException(typeof(EmptyStringArgumentException))]
		public void TestCheckNotEmpty_EmptyArgument()
		{
			ArgumentHelper.CheckNotEmpty("argument", "");
		}
		[Test]
		[ExpectedException(typeof(EmptyStringArgumentException))]
		public void TestCheckNotEmpty_BlankArgument()
		{
			// Whitespace-only text counts as empty, so two spaces throw just as an empty string
			// does.
			ArgumentHelper.CheckNotEmpty("argument", "  ");
		}
		[Test]
		public void TestCheckNotEmpty_NonEmptyArgument()
		{
			ArgumentHelper.CheckNotEmpty("argument", "xxx");
		}
		[Test]
		[ExpectedException(typeof(NullArgumentException))]
		public void TestCheckNotNullOrEmpty_NullArgument()
		{
			ArgumentHelper.CheckNotNullOrEmpty("argument", null);
		}
		[ExpectedException(typeof(EmptyStringArgumentException))]
		[Test]
		public void TestCheckNotNullOrEmpty_EmptyArgument()
		{
			ArgumentHelper.CheckNotNullOrEmpty("argument", "");
		}
		[Test]
		[ExpectedException(typeof(EmptyStringArgumentException))]
		public void TestCheckNotNullOrEmpty_BlankArgument()
		{
			ArgumentHelper.CheckNotNullOrEmpty("argument", "  ");
		}
		[Test]
		public void TestCheckNotNullOrEmpty_NonEmptyArgument()
		{
			ArgumentHelper.CheckNotNullOrEmpty("argument", "xxx");
		}
	}
}

/*
 * NUnit fixture for ValueListConverter.CreateConverter fed from Hashtables. It covers an empty
 * list, uniform int values, mixed value types, and a source table changed after the converter is
 * built.
 */
using System;
using System.Collections;

using NUnit.Framework;

namespace LansaRio.Common.Util.Converter
{
	[TestFixture]
	public class TestCase_ValueListConverter
	{
		public void TestEmptyValueList()
		{
			Hashtable ht = new Hashtable();
			// An empty table is still expected to support standard values, with zero entries.
			ValueListConverter converter = ValueListConverter.CreateConverter( ht );
			Assert.IsTrue( converter.GetStandardValuesSupported(), "Should support standard values" );
			ICollection coll = converter.GetStandardValues();
			Assert.AreEqual( 0, coll.Count, 
				"Wrong number of entries in value list" );
		}
		
		public void TestIntegerValueList()
		{
			Hashtable ht = new Hashtable();
			ht["one"] = 1;
			ht["two"] = 2;
			ValueListConverter converter = ValueListConverter.CreateConverter( ht );
			Assert.IsTrue( converter.GetStandardValuesSupported(), "Should support standard values" );
			ICollection coll = converter.GetStandardValues();
			Assert.AreEqual( 2, coll.Count, 
				"Wrong number of entries in value list" );
			// Both stored values are boxed ints, so the converter is expected to report int as its
			// convertible type.
			Assert.AreEqual( typeof(int), converter.ConvertibleType,
				"wrong convertible type" );
		}
		
		[Test]
		[ExpectedException(typeof(MixedValueListException))]
		public void TestMixedValueTypes()
		{
			// One int value and one double value should make CreateConverter throw
			// MixedValueListException, so the converter is never used.
			Hashtable ht = new Hashtable();
			ht["one"] = 1;
			ht["two"] = 2.43;
			ValueListConverter converter = ValueListConverter.CreateConverter( ht );
		}
		
		public void TestImmutableList()
		{
			Hashtable ht = new Hashtable();
			ht["one"] = 1;
			ht["two"] = 2;
			ValueListConverter converter = ValueListConverter.CreateConverter( ht );
			// The assertion expects the converter not to see this entry added after creation, so
			// its count stays at 2.
			ht["three"] = 3;
			Assert.AreEqual( 
				2, 
				converter.GetStandardValues().Count, 
				"Wrong number of entries in value list" );
		}
	}
}

/*
 * Exercises the HashSet collection with NUnit, and each test starts from an empty set created in
 * SetUp. Mutators are checked both by their bool result, which is true only when the set changed,
 * and by Count and Contains afterwards. HashCodeImitator supplies an object whose hash code
 * matches a string's but which equals only itself, to test colliding values in Add and Equals. The
 * last two tests round-trip a set through XmlSerializer, once directly and once as a property of
 * HashSetContainer, and compare the result with Equals.
 */
using System;
using System.Collections;
using System.IO;
using System.Xml.Serialization;
using NUnit.Framework;

namespace LansaRio.Common.Util
{
	// ------------------------------------------------------
	[TestFixture]
	public class HashSet_Test
	{
		/// <summary>
		/// SetUp recreates this before every test and TearDown clears it, so no test sees another
		/// test's elements.
		/// </summary>
		private HashSet _hashSet  = null;

		// ------------------------------------------------------
		[SetUp]
		public void SetUp()
		{
			_hashSet = new HashSet();
		}
		[TearDown]
		public void TearDown()
		{
			_hashSet = null;
		}

		// ------------------------------------------------------
		[Test]
		public void Add()
		{
			// add first new value
			Assert.IsTrue( _hashSet.Add("value1") );
			Assert.AreEqual(1, _hashSet.Count);
			Assert.IsTrue( _hashSet.Contains("value1") );
			
			Assert.IsTrue( _hashSet.Add("value2") );
			Assert.AreEqual(2, _hashSet.Count);
			Assert.IsTrue( _hashSet.Contains("value1") );
			Assert.IsTrue( _hashSet.Contains("value2") );

			// add existing value
			Assert.IsFalse( _hashSet.Add("value1") );
			Assert.AreEqual(2, _hashSet.Count);
			Assert.IsTrue( _hashSet.Contains("value1") );
			Assert.IsTrue( _hashSet.Contains("value2") );

			// add null caused exception
			try
			{
				// Null must be rejected with ArgumentNullException, and the two stored values must
				// be left as they were.
				_hashSet.Add(null);
				// This runs only if Add(null) returned normally, and the AssertionException it
				// throws is not caught by the ArgumentNullException handler below, so the test
				// fails.
				Assert.Fail("No exception thrown");
			}
			catch(ArgumentNullException)
			{
				Assert.AreEqual(2, _hashSet.Count);
				Assert.IsTrue( _hashSet.Contains("value1") );
				Assert.IsTrue( _hashSet.Contains("value2") );
			}

			// imitate the same hashcode different values
			HashCodeImitator imitator = new HashCodeImitator("value1");
			// The imitator shares the hash code of "value1" but is not equal to it, so the set
			// must store it as a third element rather than treat it as a duplicate.
			Assert.IsTrue( _hashSet.Add(imitator) );
			Assert.AreEqual(3, _hashSet.Count);
			Assert.IsTrue( _hashSet.Contains("value1") );
			Assert.IsTrue( _hashSet.Contains("value2") );
			Assert.IsTrue( _hashSet.Contains(imitator) );
		}

		/// <summary>
		/// AddAll returns true when at least one element was new: {"value1","value4"} adds only
		/// "value4", takes Count from 3 to 4 and still reports true, while a batch of existing
		/// values reports false.
		/// </summary>
		[Test]
		public void AddAll()
		{
			// new values
			Assert.IsTrue( _hashSet.AddAll( new string[] {"value1", "value2", "value3"}) );
			Assert.AreEqual(3, _hashSet.Count);
			Assert.IsTrue( _hashSet.Contains("value1") );
			Assert.IsTrue( _hashSet.Contains("value2") );
			Assert.IsTrue( _hashSet.Contains("value3") );

			// existing values
			Assert.IsFalse( _hashSet.AddAll( new string[] {"value1", "value2"}) );
			Assert.AreEqual(3, _hashSet.Count);
			Assert.IsTrue( _hashSet.Contains("value1") );
			Assert.IsTrue( _hashSet.Contains("value2") );
			Assert.IsTrue( _hashSet.Contains("value3") );

			// some exist
			Assert.IsTrue( _hashSet.AddAll( new string[] {"value1", "value4"}) );
			Assert.AreEqual(4, _hashSet.Count);
			Assert.IsTrue( _hashSet.Contains("value1") );
			Assert.IsTrue( _hashSet.Contains("value2") );
			Assert.IsTrue( _hashSet.Contains("value3") );
			Assert.IsTrue( _hashSet.Contains("value4") );
		}

		// ------------------------------------------------------
		[Test]
		public void Clear()
		{
			Assert.IsTrue( _hashSet.Add("value1") );
			Assert.IsTrue( _hashSet.Add("value2") );
			Assert.IsTrue( _hashSet.Add("value3") );

			_hashSet.Clear();

			Assert.AreEqual(0, _hashSet.Count);
		}

		// ------------------------------------------------------
		[Test]
		public void ContainsAll()
		{
			ArrayList values = new ArrayList();
			values.Add("value1");
			values.Add("value2");
			values.Add("value3");

			Assert.IsTrue( _hashSet.AddAll( values ) );
			Assert.IsTrue( _hashSet.ContainsAll( values ) );
			
			_hashSet.Remove("value1");

			// Removing one of the three listed values is enough to make ContainsAll false.
			Assert.IsFalse( _hashSet.ContainsAll( values ) );
		}

		// ------------------------------------------------------
		[Test]
		public void IsEmpty()
		{
			Assert.IsTrue( _hashSet.IsEmpty );

			_hashSet.Add("value");
			Assert.IsFalse( _hashSet.IsEmpty );			
		}

		// ------------------------------------------------------
		[Test]
		public void Remove()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			Assert.AreEqual( 2, _hashSet.Count );
			Assert.IsTrue( _hashSet.Contains("value1") );
			Assert.IsTrue( _hashSet.Contains("value2") );

			Assert.IsTrue( _hashSet.Remove( "value1" ) );
			Assert.AreEqual( 1, _hashSet.Count );
			Assert.IsTrue( _hashSet.Contains("value2") );

			// Removing an absent value reports false and leaves Count at 1.
			Assert.IsFalse( _hashSet.Remove( "value3" ) );
			Assert.AreEqual( 1, _hashSet.Count );
			Assert.IsTrue( _hashSet.Contains("value2") );
		}

		// ------------------------------------------------------
		[Test]
		public void RemoveAll()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");
			_hashSet.Add("value4");

			Assert.IsTrue( _hashSet.RemoveAll( new string[] {"value2", "value3"} ) );
			Assert.AreEqual( 2, _hashSet.Count );
			Assert.IsTrue( _hashSet.Contains("value1") );
			Assert.IsTrue( _hashSet.Contains("value4") );

			Assert.IsFalse( _hashSet.RemoveAll( new string[] {"value5", "value6"} ) );
			Assert.AreEqual( 2, _hashSet.Count );
			Assert.IsTrue( _hashSet.Contains("value1") );
			Assert.IsTrue( _hashSet.Contains("value4") );

			// RemoveAll, like AddAll, reports whether anything changed, so a batch with one
			// present and one absent value still returns true and removes one element.
			Assert.IsTrue( _hashSet.RemoveAll( new string[] {"value1", "value5"} ) );
			Assert.AreEqual( 1, _hashSet.Count );
			Assert.IsTrue( _hashSet.Contains("value4") );
		}

		// ------------------------------------------------------
		[Test]
		public void CopyTo()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");

			// all elements are copied
			string[] arr = new string[10];
			int index = 0;
			_hashSet.CopyTo( arr, index );
			foreach (object obj in _hashSet)
			{
				// Comparing in enumeration order requires CopyTo to write the elements in the same
				// order the set enumerates them, starting at index.
				Assert.AreEqual( obj, arr[index++] );
			}

			// only elements after index are copied
			arr = new string[10];
			index = 5;
			// With index 5, the two elements go to slots 5 and 6 of the ten-slot array.
			_hashSet.CopyTo( arr, index );
			foreach (object obj in _hashSet)
			{
				Assert.AreEqual( obj, arr[index++] );
			}

			// copying to array of a shorter length
			arr = new string[1];
			index = 0;
			try
			{
				// Two elements cannot fit in a one-slot array, so CopyTo must throw
				// ArgumentException.
				_hashSet.CopyTo( arr, index );
				Assert.Fail("No exception thrown");
			}
			catch (ArgumentException) {}

			// when index < 0
			arr = new string[1];
			index = -1;
			try
			{
				_hashSet.CopyTo( arr, index );
				Assert.Fail("No exception thrown");
			}
			catch (ArgumentOutOfRangeException) {}

			// when array is null
			try
			{
				_hashSet.CopyTo( null, 0 );
				Assert.Fail("No exception thrown");
			}
			catch (ArgumentNullException) {}

			// if index == length of the array
			arr = new string[10];
			index = 10;
			try
			{
				// The test requires ArgumentException when index equals the array length, because
				// no slot remains at or after it.
				_hashSet.CopyTo( arr, index );
				Assert.Fail("No exception thrown");
			}
			catch (ArgumentException) {}

			// if index > length of the array
			arr = new string[10];
			index = 20;
			try
			{
				_hashSet.CopyTo( arr, index );
				Assert.Fail("No exception thrown");
			}
			catch (ArgumentException) {}

			// when type of arrays elems isn't compatible with type of set's elems
			bool[] arr2 = new bool[10];
			index = 0;
			try
			{
				// Strings cannot be stored in a bool array, and the test expects
				// InvalidCastException here rather than ArgumentException.
				_hashSet.CopyTo( arr2, index );
				Assert.Fail("No exception thrown");
			}
			catch (InvalidCastException) {}
		}

		// ------------------------------------------------------
		[Test]
		public void TestToString()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			// Only the prefix of ToString is checked, because the test does not fix the order of
			// the elements in the text.
			StringAssert.StartsWith("HashSet:[", _hashSet.ToString());
		}

		// ------------------------------------------------------
		[Test]
		public void Equals()
		{
			// two non-empty sets with the same elements
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			HashSet another = new HashSet();
			another.Add("value1");
			another.Add("value2");
			another.Add("value3");

			// Equals is required to be reflexive, and symmetric for two sets holding the same
			// three values.
			Assert.IsTrue( _hashSet.Equals( _hashSet ) );
			Assert.IsTrue( _hashSet.Equals( another ) );
			Assert.IsTrue( another.Equals( _hashSet ) );

			// two non-empty sets with different length
			_hashSet.Remove("value1");

			// The sets now hold 2 elements against 3, and sets of different size are unequal.
			Assert.IsFalse( _hashSet.Equals( another ) );
			Assert.IsFalse( another.Equals( _hashSet ) );

			// two non-empty sets with the same length but one contains an element 
			// that other doesn't 
			_hashSet.Add( new HashCodeImitator("value1") );
			// Both sets hold 3 elements, but the imitator matches nothing in another despite
			// sharing the hash of "value1", so equality must check membership and not just counts
			// or hash codes.
			Assert.IsFalse( _hashSet.Equals( another ) );
			Assert.IsFalse( another.Equals( _hashSet ) );
		}

		// ------------------------------------------------------
		[Test]
		public void ReadOnly()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			ISet set = HashSet.ReadOnly( _hashSet );

			// No try block surrounds these calls on the read-only wrapper, so they must return
			// without throwing, and they must leave the contents unchanged.
			set.Add("value4");
			set.AddAll( new string[] {"value5", "value6"} );
			set.Remove( "value1" );
			set.RemoveAll( new string[] {"value2"} );
			set.Clear();
			
			// assert that all modifications were rejected
			Assert.IsTrue( set.IsReadOnly );
			Assert.AreEqual( 3, set.Count );
			Assert.IsTrue( set.Contains("value1") );
			Assert.IsTrue( set.Contains("value2") );
			Assert.IsTrue( set.Contains("value3") );

			// assert that when underlying set is changed 
			// then the wrapper is changed
			_hashSet.Add("value4");
			// ReadOnly wraps the original set rather than copying it, so changes made through
			// _hashSet show through the wrapper: Count is 3, holding value2, value3 and value4.
			_hashSet.Remove( "value1" );
			Assert.AreEqual( 3, set.Count );
			Assert.IsTrue( set.Contains("value2") );
			Assert.IsTrue( set.Contains("value3") );
			Assert.IsTrue( set.Contains("value4") );
		}

		// ------------------------------------------------------
		[Test]
		public void Serialisation()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			// The set is serialized into memory and then deserialized from a new stream over the
			// written bytes; AreEqual relies on the set's own Equals, so the copy must hold the
			// same elements.
			XmlSerializer serializer = new XmlSerializer( typeof(HashSet) );
			MemoryStream stream = new MemoryStream();
			serializer.Serialize( stream, _hashSet );
			// Only the bytes written: GetBuffer's whole internal buffer has zeros after the XML,
			// which an XML reader rejects.
			byte[] buffer = stream.ToArray();
			stream.Close();

			stream = new MemoryStream( buffer );
			HashSet deserializedHashSet = (HashSet) serializer.Deserialize( stream );
			Assert.AreEqual( _hashSet, deserializedHashSet );
		}

		// ------------------------------------------------------
		[Test]
		public void ContainerSerialization()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			// This is the same round trip, but with the set held in a property of another type, so
			// it is written under the XmlArray and XmlArrayItem names declared on that property.
			HashSetContainer container = new HashSetContainer( _hashSet );
			XmlSerializer serializer = new XmlSerializer( typeof(HashSetContainer) );
			MemoryStream stream = new MemoryStream();
			serializer.Serialize( stream, container );
			byte[] buffer = stream.ToArray();
			stream.Close();

			stream = new MemoryStream( buffer );
			HashSetContainer deserializedContainer = (HashSetContainer) serializer.Deserialize( stream );
			Assert.AreEqual( _hashSet, deserializedContainer.Set );
		}

		// ------------------------------------------------------
		[XmlType("container")]
		public class HashSetContainer
		{
			/// <summary>
			/// XmlSerializer needs a public parameterless constructor to create the container while
			/// deserializing.
			/// </summary>
			public HashSetContainer()
			{}
			public HashSetContainer( HashSet hashSet )
			{
				_hashSet = hashSet;
			}

			/// <summary>
			/// The set is written as an "items" element holding one "item" element per value.
			/// </summary>
			[XmlArray( ElementName="items" )]
			[XmlArrayItem( ElementName="item" )]
			public HashSet Set
			{
				get { return _hashSet; }
				set { _hashSet = value; }
			}
			private HashSet _hashSet;
		}

		// ------------------------------------------------------
		private class HashCodeImitator
		{
			public HashCodeImitator( object obj )
			{
				_object = obj;
			}

			/// <summary>
			/// Delegating to the wrapped object gives HashCodeImitator("value1"), for example, the
			/// same hash code as the string "value1".
			/// </summary>
			public override int GetHashCode()
			{
				return _object.GetHashCode();
			}
			/// <summary>
			/// Equality is by reference only, so the imitator never equals the string whose hash it
			/// copies, nor any other imitator of that string.
			/// </summary>
			public override bool Equals( object obj )
			{
				return obj == this;
			}

			private object _object;
		}
	}
}

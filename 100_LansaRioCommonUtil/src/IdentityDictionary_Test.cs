/*
 * Shows that IdentityDictionary finds entries by object reference, not by Equals. The test key
 * type claims to equal everything and reports whatever hash code it is given, which makes it easy
 * to build look-alike keys. The single test adds entries one step at a time. After each step it
 * rechecks Count, ContainsKey and the indexer for every key so far, including one key that was
 * never added.
 */
using NUnit.Framework;
using System;

namespace LansaRio.Common.Util
{
	[TestFixture]
	public class IdentityDictionary_Test
	{
		private IdentityDictionary _identityDictionary;

		[SetUp]
		public void SetUp() {
			_identityDictionary = new IdentityDictionary();
		}

		[TearDown]
		public void TearDown() {
			_identityDictionary = null;
		}
		
		/// <summary>Test that the IdentityDictionary respects 'real' object identity</summary>
		/// i.e <code>obj1==obj2</code>, rather than just (potentially erroneous) equality comparisons
		/// <see cref="EqualsHelper_Test.CollectionTests"/> for a demonstration of the potential problems
		/// avoided by using the <code>IdentityDictionary</code>
		[Test]
		public void Usage()
		{
			EqualsEverything key1 = new EqualsEverything(10);
			// key2 has the same hash code as key1 and its Equals returns true. A dictionary based
			// on Equals would find key1's entry for it, but here it must stay absent.
			EqualsEverything key2 = new EqualsEverything(10);
			
			_identityDictionary[key1]="value1";
			Assert.AreEqual(1,_identityDictionary.Count);
			Assert.IsTrue(_identityDictionary.ContainsKey(key1));
			Assert.IsFalse(_identityDictionary.ContainsKey(key2));
			Assert.AreEqual("value1",_identityDictionary[key1]);
			// Reading a key that is not present through the indexer returns null and does not
			// throw.
			Assert.IsNull(_identityDictionary[key2]);
			
			EqualsEverything key3 = new EqualsEverything(11);
			// key3 has a different hash code but still claims equality with key1, so it must
			// become a separate entry and raise Count to 2.
			_identityDictionary[key3]="value2";
			Assert.AreEqual(2,_identityDictionary.Count);
			Assert.IsTrue(_identityDictionary.ContainsKey(key1));
			Assert.IsFalse(_identityDictionary.ContainsKey(key2));
			Assert.IsTrue(_identityDictionary.ContainsKey(key3));
			Assert.AreEqual("value1",_identityDictionary[key1]);
			Assert.IsNull(_identityDictionary[key2]);
			Assert.AreEqual("value2",_identityDictionary[key3]);
			
			String key4 ="key4";
			_identityDictionary[key4]="value3";
			Assert.AreEqual(3,_identityDictionary.Count);
			Assert.IsTrue(_identityDictionary.ContainsKey(key1));
			Assert.IsFalse(_identityDictionary.ContainsKey(key2));
			Assert.IsTrue(_identityDictionary.ContainsKey(key3));
			Assert.IsTrue(_identityDictionary.ContainsKey(key4));
			Assert.AreEqual("value1",_identityDictionary[key1]);
			Assert.IsNull(_identityDictionary[key2]);
			Assert.AreEqual("value2",_identityDictionary[key3]);
			Assert.AreEqual("value3",_identityDictionary[key4]);

			// Assigning to a key that is already present replaces its value and adds nothing, so
			// Count stays at 3.
			_identityDictionary[key1]="newValue";
			Assert.AreEqual(3,_identityDictionary.Count);
			Assert.IsTrue(_identityDictionary.ContainsKey(key1));
			Assert.IsFalse(_identityDictionary.ContainsKey(key2));
			Assert.IsTrue(_identityDictionary.ContainsKey(key3));
			Assert.IsTrue(_identityDictionary.ContainsKey(key4));
			Assert.AreEqual("newValue",_identityDictionary[key1]);
			Assert.IsNull(_identityDictionary[key2]);
			Assert.AreEqual("value2",_identityDictionary[key3]);
			Assert.AreEqual("value3",_identityDictionary[key4]);
		}

		/// <summary>
		/// Equals always returns true and GetHashCode returns the number given to the constructor.
		/// Two instances built with the same number therefore look the same to any lookup based on
		/// equality.
		/// </summary>
		class EqualsEverything 
		{
			private int _hashCode;

			public EqualsEverything(int hashCode)
			{
				_hashCode = hashCode;
			}
			
			public override bool Equals(Object obj)
			{
				return true;
			}

			public override int GetHashCode() {
				return _hashCode;
			}
		}
	}
}

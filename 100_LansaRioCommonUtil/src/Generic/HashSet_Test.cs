/*
 * NUnit tests for the HashSet<T> of this namespace, which adds AddAll, ContainsAll, RemoveAll,
 * IsEmpty and ReadOnly to the usual set calls. SetUp gives every test a new empty string set, so
 * no test sees another's contents. The tests pin down duplicate and null handling, bulk-call
 * results, CopyTo bounds, ToString and Equals, the read-only wrapper, and XML round trips.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Xml.Serialization;
using NUnit.Framework;

namespace LansaRio.Common.Util.Generic
{
	[TestFixture]
	public class HashSet_Test
	{
		/// <summary>
		/// Holds the set as a property, so ContainerSerialization can check the round trip when the
		/// set is not the XML root.
		/// </summary>
		[XmlType("container")]
		public class HashSetContainer
		{
			private HashSet<string> _hashSet;

			public HashSetContainer()
			{
			}

			public HashSetContainer(HashSet<string> hashSet)
			{
				_hashSet = hashSet;
			}

			/// <summary>
			/// Written as an items element with one item element per member, inside the container
			/// element named by XmlType.
			/// </summary>
			[XmlArray(ElementName = "items")]
            [XmlArrayItem(ElementName = "item")]			public HashSet<string> Set
			{
				get { return _hashSet; }
				set { _hashSet = value; }
			}
		}

		private HashSet<string> _hashSet;

		[SetUp]
		public void SetUp()
		{
			_hashSet = new HashSet<string>();
		}

		[TearDown]
		public void TearDown()
		{
			_hashSet = null;
		}

		[Test]
		public void Add()
		{
			_hashSet.Add("value1");
			Assert.AreEqual(1, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value1"));

			_hashSet.Add("value2");
			Assert.AreEqual(2, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value1"));
			Assert.IsTrue(_hashSet.Contains("value2"));

			// Adding value1 again leaves Count at 2, because a duplicate is not stored twice.
			_hashSet.Add("value1");
			Assert.AreEqual(2, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value1"));
			Assert.IsTrue(_hashSet.Contains("value2"));

			try
			{
				// Null must throw ArgumentNullException. Assert.Fail raises an NUnit assertion
				// exception instead, which this catch does not take, and the catch checks that the
				// failed call changed nothing.
				_hashSet.Add(null);
				Assert.Fail("No exception thrown");
			}
			catch (ArgumentNullException)
			{
				Assert.AreEqual(2, _hashSet.Count);
				Assert.IsTrue(_hashSet.Contains("value1"));
				Assert.IsTrue(_hashSet.Contains("value2"));
			}
		}

		[Test]
		public void AddAll()
		{
			// Members already present are skipped, so these three calls give counts 3, 3 and 4,
			// with only value4 new in the last.
			_hashSet.AddAll(new string[] {"value1", "value2", "value3"});

			Assert.AreEqual(3, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value1"));
			Assert.IsTrue(_hashSet.Contains("value2"));
			Assert.IsTrue(_hashSet.Contains("value3"));

			_hashSet.AddAll(new string[] {"value1", "value2"});

			Assert.AreEqual(3, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value1"));
			Assert.IsTrue(_hashSet.Contains("value2"));
			Assert.IsTrue(_hashSet.Contains("value3"));

			_hashSet.AddAll(new string[] {"value1", "value4"});

			Assert.AreEqual(4, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value1"));
			Assert.IsTrue(_hashSet.Contains("value2"));
			Assert.IsTrue(_hashSet.Contains("value3"));
			Assert.IsTrue(_hashSet.Contains("value4"));
		}

		[Test]
		public void Clear()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			_hashSet.Clear();

			Assert.AreEqual(0, _hashSet.Count);
		}

		[Test]
		public void ContainsAll()
		{
			List<string> first3 = new List<string>();
			first3.Add("value1");
			first3.Add("value2");
			first3.Add("value3");

			_hashSet.AddAll(first3);
			// ContainsAll is true only when every element of the argument is present, so removing
			// value1 makes it false.
			Assert.IsTrue(_hashSet.ContainsAll(first3));

			_hashSet.Remove("value1");
			Assert.IsFalse(_hashSet.ContainsAll(first3));
		}

		[Test]
		public void IsEmpty()
		{
			Assert.IsTrue(_hashSet.IsEmpty);
			_hashSet.Add("value");
			Assert.IsFalse(_hashSet.IsEmpty);
		}

		[Test]
		public void Remove()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");

			Assert.AreEqual(2, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value1"));
			Assert.IsTrue(_hashSet.Contains("value2"));

			// Remove returns true when it took an item out and false for an absent one, which
			// leaves Count unchanged.
			Assert.IsTrue(_hashSet.Remove("value1"));

			Assert.AreEqual(1, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value2"));

			Assert.IsFalse(_hashSet.Remove("value3"));

			Assert.AreEqual(1, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value2"));
		}

		[Test]
		public void RemoveAll()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");
			_hashSet.Add("value4");
			// RemoveAll returns true if at least one item went. {value2, value3} removes two.
			// {value5, value6} removes none and gives false. {value1, value5} removes one and
			// gives true, leaving only value4.
			Assert.IsTrue(_hashSet.RemoveAll(new string[] {"value2", "value3"}));

			Assert.AreEqual(2, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value1"));
			Assert.IsTrue(_hashSet.Contains("value4"));

			Assert.IsFalse(_hashSet.RemoveAll(new string[] {"value5", "value6"}));
			Assert.AreEqual(2, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value1"));
			Assert.IsTrue(_hashSet.Contains("value4"));

			Assert.IsTrue(_hashSet.RemoveAll(new string[] {"value1", "value5"}));
			Assert.AreEqual(1, _hashSet.Count);
			Assert.IsTrue(_hashSet.Contains("value4"));
		}

		[Test]
		public void CopyTo()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");

			{
				string[] array = new string[10];
				int index = 0;

				// Items must land from array[index] onward in the set's enumeration order, so the
				// loop walks the set and the array in step.
				_hashSet.CopyTo(array, index);

				foreach (string item in _hashSet)
				{
					Assert.AreEqual(item, array[index++]);
				}
			}

			{
				string[] array = new string[10];
				int index = 5;

				_hashSet.CopyTo(array, index);

				foreach (string item in _hashSet)
				{
					Assert.AreEqual(item, array[index++]);
				}
			}

			{
				string[] array = new string[1];
				int index = 0;

				try
				{
					// Two items cannot fit a one-slot array, so CopyTo must throw
					// ArgumentException.
					_hashSet.CopyTo(array, index);
					Assert.Fail("No exception thrown");
				}
				catch (ArgumentException)
				{
				}
			}

			{
				string[] array = new string[1];
				int index = -1;

				try
				{
					// A negative index must throw ArgumentOutOfRangeException specifically; a
					// plain ArgumentException would escape this catch and fail the test.
					_hashSet.CopyTo(array, index);
					Assert.Fail("No exception thrown");
				}
				catch (ArgumentOutOfRangeException)
				{
				}
			}

			try
			{
				_hashSet.CopyTo(null, 0);
				Assert.Fail("No exception thrown");
			}
			catch (ArgumentNullException)
			{
			}

			{
				string[] array = new string[10];
				int index = 10;

				try
				{
					// Index 10 equals the length of the ten-slot array, and 20 is past it, so
					// there is no room. Either ArgumentException or its subclass
					// ArgumentOutOfRangeException passes.
					_hashSet.CopyTo(array, index);
					Assert.Fail("No exception thrown");
				}
				catch (ArgumentException)
				{
				}
			}

			{
				string[] array = new string[10];
				int index = 20;

				try
				{
					_hashSet.CopyTo(array, index);
					Assert.Fail("No exception thrown");
				}
				catch (ArgumentException)
				{
				}
			}
		}

		[Test]
		public void TestToString()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			// Members are expected comma-separated with no spaces, in the order they were added,
			// so this relies on enumeration following that order.
			Assert.AreEqual("HashSet:[value1,value2,value3]", _hashSet.ToString());
		}

		[Test]
		public void Equals()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			HashSet<string> second = new HashSet<string>();

			second.Add("value1");
			second.Add("value2");
			second.Add("value3");

			// Equals compares contents in both directions, and removing value1 makes it false both
			// ways.
			Assert.IsTrue(_hashSet.Equals(_hashSet));
			Assert.IsTrue(_hashSet.Equals(second));
			Assert.IsTrue(second.Equals(_hashSet));

			_hashSet.Remove("value1");

			Assert.IsFalse(_hashSet.Equals(second));
			Assert.IsFalse(second.Equals(_hashSet));
		}

		[Test]
		public void ReadOnly()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");
		
			// Every change made through the wrapper must return without throwing and have no
			// effect, as the checks after Clear show all three members still there.
			ISet<string> readOnly = HashSet<string>.ReadOnly(_hashSet);

			readOnly.Add("value4");

			readOnly.AddAll(new string[] {"value5", "value6"});

			readOnly.Remove("value1");

			readOnly.RemoveAll(new string[] {"value2"});

			readOnly.Clear();
			
			Assert.IsTrue(readOnly.IsReadOnly);

			Assert.AreEqual(3, readOnly.Count);
			Assert.IsTrue(readOnly.Contains("value1"));
			Assert.IsTrue(readOnly.Contains("value2"));
			Assert.IsTrue(readOnly.Contains("value3"));

			// Changes to the underlying set show through the wrapper, so it is a view and not a
			// copy: value4 replaces value1 and Count stays 3.
			_hashSet.Add("value4");
			_hashSet.Remove("value1");

			Assert.AreEqual(3, readOnly.Count);
			Assert.IsTrue(readOnly.Contains("value2"));
			Assert.IsTrue(readOnly.Contains("value3"));
			Assert.IsTrue(readOnly.Contains("value4"));
		}

		[Test]
		public void Serialisation()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			XmlSerializer xmlSerializer = new XmlSerializer(typeof(HashSet<string>));

			MemoryStream memStream = new MemoryStream();

			xmlSerializer.Serialize(memStream, _hashSet);
			// Only the bytes written: GetBuffer's whole internal buffer has zeros after the XML,
			// which an XML reader rejects.
			byte[] binaryData = memStream.ToArray();
			memStream.Close();

			memStream = new MemoryStream(binaryData);
			HashSet<string> copyOfHashSet = (HashSet<string>) xmlSerializer.Deserialize(memStream);

			Assert.AreEqual(_hashSet, copyOfHashSet);
		}

		[Test]
		public void ContainerSerialization()
		{
			_hashSet.Add("value1");
			_hashSet.Add("value2");
			_hashSet.Add("value3");

			HashSetContainer container = new HashSetContainer(_hashSet);

			XmlSerializer xmlSerializer = new XmlSerializer(typeof(HashSetContainer));

			MemoryStream memStream = new MemoryStream();

			xmlSerializer.Serialize(memStream, container);
			byte[] binaryData = memStream.ToArray();
			memStream.Close();

			memStream = new MemoryStream(binaryData);
			HashSetContainer copyOfContainer = (HashSetContainer) xmlSerializer.Deserialize(memStream);

			Assert.AreEqual(_hashSet, copyOfContainer.Set);
		}

		[Test]
		public void NonStringHashSet()
		{
			// try some set operations with a value type
			HashSet<int> hashSet = new HashSet<int>();

			// On an int set, Remove returns true the first time 2 is taken out and false the
			// second time, and Count stays at 2.
			hashSet.Add(1);
			hashSet.Add(2);
			hashSet.Add(4);
			Assert.AreEqual(3, hashSet.Count);

			Assert.IsTrue(hashSet.Remove(2));
			Assert.AreEqual(2, hashSet.Count);

			Assert.IsFalse(hashSet.Remove(2));
			Assert.AreEqual(2, hashSet.Count);

			Assert.IsTrue(hashSet.Contains(1));
			Assert.IsTrue(hashSet.Contains(4));
		}
	}
}

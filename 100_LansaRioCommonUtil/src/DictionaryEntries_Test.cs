/*
 * Round-trips Hashtables through XmlSerializer and checks that the result equals the original.
 * Each test fills a Hashtable, wraps it in TestDictionaryContainer, serializes it into a
 * MemoryStream, reads it back from a new stream over the same buffer, and compares the two with
 * EqualsHelper.Equals. The container hides the raw IDictionary from the serializer and exposes it
 * as a DictionaryEntries array, built on write and unpacked on read. TestKey and TestValue are the
 * complex key and value types; their value-based Equals and GetHashCode let the deserialized
 * copies match the originals.
 */
using System;
using System.Collections;
using System.IO;
using System.Xml.Serialization;
using NUnit.Framework;


namespace LansaRio.Common.Util
{
	[TestFixture]
	public class DictionaryEntries_Test
	{
		[Test]
		public void TestSerialization_SimpleTypes()
		{
			Hashtable dictionary = new Hashtable();
			dictionary.Add(1, "hello");
			dictionary.Add(2, "world");

			MemoryStream ms = new MemoryStream();
			XmlSerializer serializer = new XmlSerializer(typeof (TestDictionaryContainer));
			serializer.Serialize(ms, new TestDictionaryContainer(dictionary));
			// After Serialize the stream sits at its end, so wrapping its buffer in a new
			// MemoryStream gives a reader that starts at position 0.
			ms = new MemoryStream(ms.GetBuffer());
			TestDictionaryContainer container = (TestDictionaryContainer) serializer.Deserialize(ms);

			Assert.IsTrue(EqualsHelper.Equals(dictionary, container.Dictionary));
		}

		[Test]
		public void TestSerialization_NullValue()
		{
			Hashtable dictionary = new Hashtable();
			// Hashtable accepts a null value but not a null key, so this checks that a null entry
			// value survives the round trip.
			dictionary.Add(1, null);
			dictionary.Add(2, "world");

			MemoryStream ms = new MemoryStream();
			XmlSerializer serializer = new XmlSerializer(typeof (TestDictionaryContainer));
			serializer.Serialize(ms, new TestDictionaryContainer(dictionary));
			ms = new MemoryStream(ms.GetBuffer());
			TestDictionaryContainer container = (TestDictionaryContainer) serializer.Deserialize(ms);

			Assert.IsTrue(EqualsHelper.Equals(dictionary, container.Dictionary));
		}

		[Test]
		public void TestSerialization_ComplexTypes()
		{
			Hashtable dictionary = new Hashtable();
			TestKey key = new TestKey(1, "key no. 1");
			dictionary.Add(key, new TestValue(1, "value no. 1"));
			dictionary[new TestKey(2, "key no. 2")] = new TestValue(2, "value no. 2");
			dictionary[new TestKey(3, "key no. 3")] = new TestValue(3, "value no. 3");

			MemoryStream ms = new MemoryStream();
			XmlSerializer serializer = new XmlSerializer(typeof (TestDictionaryContainer));
			serializer.Serialize(ms, new TestDictionaryContainer(dictionary));
			// Yuk! otherwise the deserialise doesn't work
			ms = new MemoryStream(ms.GetBuffer());
			TestDictionaryContainer container = (TestDictionaryContainer) serializer.Deserialize(ms);

			Assert.IsTrue(EqualsHelper.Equals(dictionary, container.Dictionary));
		}

		#region Nested type: DictionaryEntries_Test

		/// <summary>
		/// XmlInclude makes TestKey and TestValue known to the serializer built for this container,
		/// which has no member of either type to find them through.
		/// </summary>
		[XmlType("container")]
		[XmlInclude(typeof (TestKey))]
		[XmlInclude(typeof (TestValue))]
		public class TestDictionaryContainer
		{
			private IDictionary _dictionary;

			public TestDictionaryContainer()
			{}

			public TestDictionaryContainer(IDictionary dictionary)
			{
				this._dictionary = dictionary;
			}

			/// <summary>
			/// XmlIgnore keeps the IDictionary, which XmlSerializer cannot handle, out of the XML;
			/// the data travels only through DictionaryEntries below.
			/// </summary>
			[XmlIgnore]
			public IDictionary Dictionary
			{
				get { return _dictionary; }
				set { _dictionary = value; }
			}

			[XmlArray("things")]
			[XmlArrayItem("thing")]
			public DictionaryEntries DictionaryEntries
			{
				get
				{
					// A null dictionary yields a null array, and setting a null array clears the
					// dictionary, so null holds in both directions.
					if (_dictionary != null)
						return new DictionaryEntries(_dictionary);
					else
						return null;
				}

				set
				{
					if (value != null)
						_dictionary = value.Dictionary;
					else
						_dictionary = null;
				}
			}
		}

		[XmlType]
		public class TestKey
		{
			/// <summary>
			/// Key fields are written as child elements while TestValue uses attributes, so the
			/// complex test covers both forms.
			/// </summary>
			[XmlElement("key1")] public int Key1;
			
			[XmlElement("key2")] public string Key2;

			public TestKey()
			{}

			public TestKey(int key1, string key2)
			{
				this.Key1 = key1;
				this.Key2 = key2;
			}

			public override string ToString()
			{
				return Key1 + " " + Key2;
			}

			public override bool Equals(object obj)
			{
				if (obj == this)
					return true;
				else if (obj is TestKey)
				{
					var other = (TestKey)obj;
					return Key1 == other.Key1 && EqualsHelper.Equals(Key2, other.Key2);
				}
				else
					return false;
			}

			public override int GetHashCode()
			{
				int hashCode_ = 17;
				EqualsHelper.HashCode(Key1, ref hashCode_);
				EqualsHelper.HashCode(Key2, ref hashCode_);
				return hashCode_;
			}
		}

		[XmlType]
		public class TestValue
		{
			[XmlAttribute("value1")] public int Value1;
			
			[XmlAttribute("value2")] public string Value2;

			public TestValue()
			{}

			public TestValue(int value1, string value2)
			{
				this.Value1 = value1;
				this.Value2 = value2;
			}

			public override bool Equals(object obj)
			{
				if (obj == this)
					return true;

				return Value1.Equals(((TestValue) obj).Value1) && Value2.Equals(((TestValue) obj).Value2);
			}

			public override int GetHashCode()
			{
				int hashCode_ = 17;
				EqualsHelper.HashCode(Value1, ref hashCode_);
				EqualsHelper.HashCode(Value2, ref hashCode_);
				return hashCode_;
			}

			public override string ToString()
			{
				return Value1 + " " + Value2;
			}
		}

		#endregion
	}
}

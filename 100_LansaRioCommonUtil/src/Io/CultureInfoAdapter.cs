using System;
using System.Globalization;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// Wrapper class that allows serialisation of a CultureInfo that can't otherwise be done because
	/// a CultureInfo doesn't have a default constructor.
	///
	/// All that is serialised is the culture name
	/// </summary>
	public class CultureInfoAdapter : IXmlSerializable
	{
		private string _cultureName;

		/// <summary>
		/// Constructor. Need this for serialising.
		/// </summary>
		public CultureInfoAdapter()
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="cultureInfo">The culture to wrap.</param>
		public CultureInfoAdapter(CultureInfo cultureInfo)
		{
			ArgumentHelper.CheckNotNull("cultureInfo", cultureInfo);
			
			// Only the name is kept. Any custom settings on the given culture are lost, and
			// ToCultureInfo builds a fresh culture from the name.
			_cultureName = cultureInfo.Name;
		}

		#region Methods

		/// <summary>
		/// Convert this object to a CultureInfo instance.
		/// </summary>
		/// <returns></returns>
		public CultureInfo ToCultureInfo()
		{
			// This throws if the name was never set, for example after the default constructor
			// with no ReadXml or setter call.
			return new CultureInfo(_cultureName);
		}

		#endregion

		#region IXmlSerializable Members

		/// <inheritdoc cref="IXmlSerializable"/>
		public XmlSchema GetSchema()
		{
			return null;
		}

		/// <inheritdoc cref="IXmlSerializable"/>
		public void ReadXml(XmlReader reader)
		{
			// The attribute must be read before ReadPastAttributes moves the reader on. If the
			// attribute is absent, the field is left to ReadAttribute.
			XmlSerialisationHelper.ReadAttribute(reader, "Name", ref _cultureName);
			XmlSerialisationHelper.ReadPastAttributes(reader);
		}

		/// <inheritdoc cref="IXmlSerializable"/>
		public void WriteXml(XmlWriter writer)
		{
			XmlSerialisationHelper.WriteAttribute(writer, "Name", _cultureName);
		}

		#endregion

		#region properties

		/// <summary>
		/// The name of the culture.
		/// </summary>
		[XmlAttribute("Name")]
		public string Name
		{
			get { return _cultureName; }
			set { _cultureName = value; }
		}

		#endregion

		#region Override Methods

		/// <summary>
		/// The string representation of this object.
		/// </summary>
		/// <returns>This classes string representation.</returns>
		public override string ToString()
		{
			return _cultureName;
		}

		/// <summary>
		/// Tests equality with this object.
		/// </summary>
		/// <param name="obj">Object to test.</param>
		/// <returns>True if this object is equal to obj, false if not</returns>
		public override bool Equals(object obj)
		{
			if (ReferenceEquals(this, obj))
			{
				return true;
			}

			var other = obj as CultureInfoAdapter;

			// Equality rests only on the culture name, so two adapters built from different
			// instances of the same culture are equal.
			return other != null
				   && EqualsHelper.Equals(_cultureName, other._cultureName);
		}

		/// <summary>
		/// Get hashcode for this object.
		/// </summary>
		/// <returns>hashcode for this object.</returns>
		public override int GetHashCode()
		{
			// The hash uses the same single field as Equals, which keeps equal adapters hashing
			// alike.
			int hash = 13;
			EqualsHelper.HashCode(_cultureName, ref hash);
			return hash;
		}

		#endregion
	}
}

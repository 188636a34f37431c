using System.Xml;
using System.ComponentModel;
using System;
using LansaRio.Common.Util.Io;
using LansaRio.Common.Util.Error;
using System.Xml.Serialization;
using System.Xml.Schema;

namespace LansaRio.Common.Util.Id
{
	/// <summary>
	/// Base class for identifiers backed by a <see cref="Guid"/>.
	/// </summary>
	[CLSCompliant(false)]
	public abstract class AbstractId: IXmlSerializable
	{  
		private const string ATTR_ID = "id";		
		[CLSCompliant (false)]
		protected Guid _id;

		/// <summary>		
		/// Constructor. Creates a new id, using a new <see cref="Guid"/>.
		/// </summary>
		protected AbstractId() : this(Guid.NewGuid()) 
		{			
		}
 
		/// <summary>		
		/// Constructor. Creates a new id, using the given <see cref="Guid"/>.
		/// </summary>
		protected AbstractId(Guid key)
		{
			// Guid is a value type, so this check has nothing to reject; an empty Guid is
			// accepted.
			NullArgumentException.Check("key", key);
			_id = key;
		}
		
		/// <summary>
		/// Overloaded constructor. Idnetifier is parsed from the specified string.
		/// </summary>
		protected AbstractId(string key)
		{
			NullArgumentException.Check("key", key);
			try
			{
				// The Guid constructor accepts the standard text forms; other text is reported as
				// BadlyFormedIdException.
				_id = new Guid(key);
			}
			catch (FormatException fe)
			{
				throw new BadlyFormedIdException(fe, key);
			}
		}
		
		/// <summary>
		/// Gets this id's string representation.
		/// </summary> 
		public virtual string StringRepresentation
		{
			get {return _id.ToString();}
		}
		
		/// <summary>
		/// Returns the underlying Guid.
		/// </summary>
		public Guid AsGuid()
		{
			return _id;
		}

		/// <summary>
		/// Required by the IXmlSerializable interface.
		/// </summary> 
		/// <inheritdoc/>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual XmlSchema GetSchema()
		{
			return null;
		}

		/// <summary>
		/// Required by the IXmlSerializable interface.
		/// </summary> 
		/// <inheritdoc/>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void ReadXml(XmlReader reader)
		{
			
			// The using block disposes the EndElementReader once the read is done.
			using(EndElementReader endElReader=new EndElementReader(reader))
			{
				// The attribute is read before ReadPastAttributes moves the reader on.
				string guid = XmlSerialisationHelper.ReadAttribute(reader, ATTR_ID);
				XmlSerialisationHelper.ReadPastAttributes(reader);
				// A missing or malformed id attribute makes the Guid constructor throw here.
				_id = new Guid(guid);
			}
		}

		/// <summary>
		/// Required by the IXmlSerializable interface.
		/// </summary> 
		/// <inheritdoc/>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void WriteXml(XmlWriter writer)
		{
			// Only the id attribute is written; ReadXml expects the same attribute name.
			XmlSerialisationHelper.WriteAttribute(writer, ATTR_ID, _id.ToString());
		}

		/// <summary>
		/// Overridden ToString method. Returns String representation
		/// </summary>
		/// <returns>String representation, <see cref="StringRepresentation"/></returns>
		public override string ToString()
		{
			return StringRepresentation;
		}

		/// <summary>
		/// Overridden Equals method. Two instances of AbstractId are equal
		/// if they have the same Id values.
		/// </summary>
		/// <param name="obj">The other object to compare against this instance.</param>
		/// <returns>true if instance equals obj, otherwise false</returns>
		public override bool Equals(object obj)
		{
			if(obj == null)
			{
				return false;
			}
			else if (this.GetType() == obj.GetType())
			{
				return this._id.Equals(((AbstractId)obj)._id);
			}
			else
			{
				return false;
			}
		}

		/// <summary>	
		/// Overridden method retrieves the unique HashCode for this instance.
		/// Two instances are only equal if they have the same <c>Key</c> 
		/// and are of exactly the same type.
		/// </summary>
		public override int GetHashCode()
		{
			// The hash depends only on the Guid, which is consistent with Equals, because equal
			// objects always share a Guid.
			int result = 17;
			EqualsHelper.HashCode(_id, ref result);
			return result;
		}
	}
}

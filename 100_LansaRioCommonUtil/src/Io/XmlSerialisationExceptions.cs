using System;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// An element read as a reference carries no reference attribute.
	/// </summary>
	public class NotAReferenceException : SSException
	{
		internal const string __SSRES__USER = "The XML element '{0}' is not a reference.";

		public NotAReferenceException(string elementName) : base(new object[] {elementName}) {}
	}

	/// <summary>
	/// A reference id names no object read so far.
	/// </summary>
	public class UnresolvableReferenceException : SSException
	{
		internal const string __SSRES__USER = "The reference '{0}' could not be resolved to an object.";

		public UnresolvableReferenceException(string id) : base(new object[] {id}) {}

		public UnresolvableReferenceException(Exception cause, string id) : base(cause, new object[] {id}) {}
	}

	/// <summary>
	/// A type to be read has no public default constructor.
	/// </summary>
	public class MissingDefaultConstructorException : SSException
	{
		internal const string __SSRES__USER = "The type '{0}' has no default constructor.";

		public MissingDefaultConstructorException(Type type) : base(new object[] {type}) {}
	}

	/// <summary>
	/// A type name written in the XML names no loadable type.
	/// </summary>
	public class UnrecognisedTypeException : SSException
	{
		internal const string __SSRES__USER = "The type '{0}' is not recognised.";

		public UnrecognisedTypeException(string typeName) : base(new object[] {typeName}) {}
	}

	/// <summary>
	/// A type named in the XML is not of the type that is expected there.
	/// </summary>
	public class UnsuitableTypeException : SSException
	{
		internal const string __SSRES__USER = "The type '{0}' is not suitable here.";

		public UnsuitableTypeException(string typeName) : base(new object[] {typeName}) {}
	}

	/// <summary>
	/// An object type tag that the reader does not support.
	/// </summary>
	public class UnsupportedObjectTypeException : SSException
	{
		internal const string __SSRES__USER = "The object type '{0}' is not supported.";

		public UnsupportedObjectTypeException(string typeName) : base(new object[] {typeName}) {}
	}
}

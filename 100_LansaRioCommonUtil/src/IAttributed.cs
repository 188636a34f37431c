using System.Collections;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// This interface represents an object to which name value pairs (Attributes) may 
	/// be attached (similar to a lookup table, or a hashmap)
	/// </summary>
	public interface IAttributed
	{

		///<summary>
		///This method returns the value of the named attribute, or null if no such attributed exists
		///</summary>		
		object GetAttribute (string key);

		///<summary>
		///This method sets the value of an existing attribute, or creates a new one
		///</summary>
		object SetAttribute (string key, object value);

		///<summary>
		///Syntactic sugar, same as calling GetAttribute(string).
		///This also allows an Anonymous is supported in ECMAScript
		///</summary>
		object this[string key]{get;set;}

		///<summary>
		///Indicates if there is already an attribute with the given key
		///</summary>
		bool HasAttribute (string key);

		///<summary>
		///Indicates if the given value is in the attributes
		///</summary>
		bool HasAttributeValue(object value);

		///<summary>
		///This method removes the attribute with the given key from
		///the object, if it exists
		///</summary>
		object RemoveAttribute (string key);
		
		///<summary>
		///A collection of which the members are the keys of the attributes contained in the 
		///object, in no particular order. Lazily evaluated, so if you want to iterate over
		///the keys, you'll need to copy the result into an array.
		///</summary>
		ICollection AttributeKeys{get;}

		///<summary>
		///A collection of which the members are the values of the attributes contained in the 
		///object, in no particular order. Lazily evaluated, so if you want to iterate over
		///the values, you'll need to copy the result into an array.
		///</summary>
		ICollection AttributeValues{get;}


		///<summary>
		///The number of attributes in the object... note that 'false' and 'null' are counted
		///as attributes as well...
		///</summary>
		int NumAttributes{get;}
	}
}

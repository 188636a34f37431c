using System;
using System.Collections;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util
{
	/// <summary>
	///	A set of objects
	/// </summary>
	[Serializable]
	public abstract class AbstractSet : ISet
	{
		/// <summary>
		/// Add an object to the set
		/// </summary>
		/// <param name="obj">the object to add to the set</param>
		/// <returns>true if the object was added, else false if the object is already in the set</returns>
		public abstract bool Add(object obj);

		/// <summary>
		/// Add all of the elements of a collection to this set
		/// </summary>
		/// <param name="collection">a collection of objects to be aded to this set</param>
		/// <returns>true if at least one of the elements was added</returns>
		public abstract bool AddAll(ICollection collection);

		/// <summary>
		/// Remove all the items from the set
		/// </summary>
		public abstract void Clear();

		/// <summary>
		/// Check for the existence of an item within the set. Note that two
		/// references to the same object always compare as equal. Two references
		/// to two different objects do not compare as equal
		/// </summary>
		/// <param name="obj">the object to look for in the set</param>
		/// <returns>true if the object exists</returns>
		public abstract bool Contains(object obj);

		/// <summary>
		/// Check for the existence of all elements of a collection. Note that
		/// references only equate as equal if they refer to the same object.
		/// So two references (with different identities) to two separate
		/// but identical objects will not equate as equal
		/// </summary>
		/// <param name="collection">the collection to test the set's contents against</param>
		/// <returns>true if all the elements in the collection exist in the set</returns>
		public abstract bool ContainsAll(ICollection collection);

		/// <summary>
		/// Removes a single reference from this set. The reference must be exactly the same
		/// object- no match will occur if an identical (but not the same) object is passed
		/// in.
		/// </summary>
		/// <param name="obj">the element to remove</param>
		/// <returns>true if the element was found and removed</returns>
		public abstract bool Remove(object obj);

		/// <summary>
		/// Removes from this set all of its elements that are contained in the
		/// specified collection (optional operation).
		/// </summary>
		/// <param name="collection">the elements to remove from this set</param>
		/// <returns>the collection of elements to remove from the set</returns>
		public abstract bool RemoveAll(ICollection collection);

		/// <summary>
		/// Copy the contents of the set to the given array. Note that objects
		/// are not cloned itno the array- only the original references are copied.
		/// </summary>
		/// <param name="array">the array to copy the contents of the set into</param>
		/// <param name="index">the starting position to copy to</param>
		public abstract void CopyTo( Array array, int index );

		/// <summary>
		/// Fetch the enumerator for the set. Items are returned in an indeterminate
		/// order!
		/// </summary>
		/// <returns>the enumerator</returns>
		public abstract IEnumerator GetEnumerator();

		/// <summary>
		/// the number of items currently in the set
		/// </summary>
		public abstract int Count
		{
			get;
		}

		/// <summary>
		/// Set up the set
		/// </summary>
		protected AbstractSet() {}

		/// <summary>
		/// true if the set is empty
		/// </summary>
		[System.Xml.Serialization.XmlIgnore]
		public virtual bool IsEmpty
		{
			// This follows the abstract Count, so it works for any subclass, including wrapping
			// views.
			get	{return (this.Count==0);}
		}
		/// <summary>
		/// true if read only, else false
		/// </summary>
		[System.Xml.Serialization.XmlIgnore]
		public virtual bool IsReadOnly
		{
			get	{return false;}
		}

		/// <summary>
		/// The synchronisation object
		/// </summary>
		[System.Xml.Serialization.XmlIgnore]
		public virtual object SyncRoot
		{
			// Subclasses must override these for ICollection synchronisation to work; the base
			// versions throw.
			get{throw new NotImplementedException("SyncRoot: not implemented!");}
		}
		
		/// <summary>
		/// Not implemented
		/// </summary>
		[System.Xml.Serialization.XmlIgnore]
		public virtual bool IsSynchronized
		{
			get{throw new NotImplementedException("IsSynchronized not implemented");}
		}

		/// <summary>
		/// Compare this set with another
		/// </summary>
		/// <param name="obj">the object to compare to. This must also be a set</param>
		/// <returns>true if sets compare as equal</returns>
		public override bool Equals(object obj)
		{
			// Equality needs only the same Count and ContainsAll, so a set of a different concrete
			// type, including a read-only view, can be equal.
			if (obj==this)
			{
				return true;
			}
			else if (!(obj is ISet))
			{
				return false;
			}
			else
			{
				ISet set = (ISet) obj;

				if ( set.Count != this.Count )
				{
					return false;
				}
				else
				{
					return this.ContainsAll(set);
				}
			}
		}

		/// <summary>
		/// Fetch the hashcode for this set
		/// </summary>
		/// <returns>the hashcode</returns>
		public override int GetHashCode()
		{
			// The seed is fixed and elements come in hashtable order, so equal sets match only if
			// EqualsHelper.HashCode ignores order.
			int hashCode = 17;

			foreach (object obj in this)
			{
				EqualsHelper.HashCode( obj, ref hashCode );
			}

			return hashCode;
		}

		/// <summary>
		/// This accessor is only provided to enable XML serialisation, since
		/// Microsoft insists on requiring anything which implements IEnumerable
		/// to provide a default accessor before it can be serialised.
		/// </summary>
		[Obsolete("This accessor is only provided to enable XML serialisation, since Microsoft insists on requiring anything which implements IEnumerable to provide a default accessor before it can be serialised.", false)]
		public object this[int index]
		{
			get
			{
				// An empty set throws for every index, and the message then gives the range as 0
				// to -1.
				if ( index < 0 || index > (this.Count-1) )
				{
					throw new ArgumentException( "index must be between 0 and " + (this.Count-1) + " inclusive, but was " + index );
				}
				// Each lookup walks the enumerator from the start, so reading every index costs
				// O(n²).
				IEnumerator enumerator = this.GetEnumerator();
				
				int pos = 0;
				object val = null;
				while ( enumerator.MoveNext() )
				{
					if (pos==index)
					{
						val = enumerator.Current;
						break;
					}
					pos++;
				}
				return val;
			}
		}
	}
}

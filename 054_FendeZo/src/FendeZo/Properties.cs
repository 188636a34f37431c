/*
 * Keeps the extended properties of one parent data object as a name-keyed dictionary of Property
 * objects and writes changed values back. Init stores the parent and loads only when the
 * collection is empty, while Refresh empties the collection and loads again. A load asks
 * Root.Data.SelectExtendedProperties for the parent's object type and upper-cased identification,
 * and turns each column of the first returned row into a Property. Update sends each changed
 * Property to Root.Data.UpdateProperty. A parent must be set through Init before any load or
 * Update.
 */
using System;
using AlnoLix.Tools;
using System.Collections;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;

namespace FendeZo
{
	/// <summary>
	///The property collection object
	/// </summary> 
	[Guid("2D5DDA96-FC1E-41bc-8D66-3693F72E6707"), ClassInterface(ClassInterfaceType.AutoDual),
	ComVisible(true), Description("The property collection object")]
	public sealed class Properties: DictionaryBase
	{		
		public class PropertiesEnumerator
		{
			private IEnumerator baseEnumerator;
			public PropertiesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public Property Current
			{
				get
				{
					object tempvar = baseEnumerator.Current;
					// Enumerating the dictionary yields DictionaryEntry pairs, so the Property is
					// taken from the entry's Value; the key is the property name.
					return (Property) ((DictionaryEntry) tempvar).Value;				
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// Points at this instance as an IDictionary, so Contains and Add go through
		/// DictionaryBase's IDictionary implementation into its inner hashtable.
		/// </summary>
		private IDictionary m_diction = null;
		private Root m_Root = null;
		private DataObjectBase m_Parent = null;

		internal Properties(Root root){m_diction = this; m_Root = root;}
		internal Root Root(){return m_Root;}
		internal DataObjectBase Parent() {return m_Parent;}
		///<summary><c>Contains</c> </summary>
		[Description("Tests if the member with the string/Key key is contained in this collection.")]
		[DispId(300001)]
		public bool Contains(string key)
		{
			// This lookup matches the stored name exactly, including case, whereas ItemByName
			// ignores case.
			return m_diction.Contains(key);
			
		}
		///<summary><c>Clear</c> </summary>
		[Description("This method is empty and does nothing. It prevents from being executed.")]
		[DispId(300002)]
		public new void Clear() {}

		/// <summary>
		///Init the collection with the object related to the parent only
		/// </summary>
		[Description("Init the collection with the object related to the parent only")]
		[DispId(300003)]
		public void Init(DataObjectBase Parent)
		{
				try
				{
					// A null argument keeps the parent set earlier; if no parent was ever set, the
					// load below fails on the null parent.
					if(Parent!=null) {m_Parent=Parent;}
					InitializeCollection();
				}
				catch(Exception RetVal_) {throw new COMTreeException(RetVal_);}
		}

		/// <summary>
		///Refresh the collection of properties
		/// </summary>
		[Description("Refresh the collection of properties")]
		[DispId(300004)]
		public void Refresh()
		{
				try
				{
					// base.Clear is called explicitly because the class's own Clear hides it with
					// an empty body; without emptying first, InitializeCollection would see a
					// non-zero Count and skip the reload.
					base.Clear();
					InitializeCollection();
				}
				catch(Exception RetVal_) {throw new COMTreeException(RetVal_);}
		}

		private bool InitializeCollection()
		{
			if(Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			try
			{
                DataTable dt = m_Root.Data.SelectExtendedProperties(m_Parent.ObjectType(),
                    m_Parent.Identification().ToString().ToUpper());

				// Only the first row is read, and a table with no rows leaves the collection
				// empty. For example, columns Color and Size with first-row values red and L add
				// two Property objects, named Color and Size.
				if(dt != null && dt.Rows.Count>0)
				{
					for(int ii = 0; ii < dt.Columns.Count; ii++)
					{
						Property obj = CreateMember(dt.Columns[ii].ColumnName, dt.Rows[0][ii].ToString());
						if(obj != null)
						{
							AddMemberToCollection(obj);
						}
					}
				}
			}
			catch(AlnoLix.Tools.DWCoreDatabaseException db_err)
			{
				// A not-found error leaves the collection empty instead of failing; every other
				// database error is rethrown.
				if(db_err.ErrorType != AlnoLix.Tools.DWCoreDatabaseExceptionType.ItemNotFound) throw db_err;
			}
			catch(Exception e){throw e;}
		}

		internal void AddMemberToCollection(Property Obj)
		{
			// Keyed by PropertyName, so two properties with the same name make Add throw
			// ArgumentException.
			m_diction.Add(Obj.PropertyName, Obj);
		}

		internal void Update()
		{
			for(int ii=0; ii<Count; ii++)
			{
				// Item walks the enumeration from the start on each call, so this loop does work
				// proportional to the square of Count.
				if(Item(ii).Changed)
				{
					try
					{
                        m_Root.Data.UpdateProperty(m_Parent.ObjectType(),
                            m_Parent.Identification().ToString().ToUpper(),
						    Item(ii).PropertyName, Item(ii).Value);
					}
					catch(Exception e){throw e;}
				}
			}
		}

		/// <summary>
		///Returns a Property by numeric Version. Returns <c>null</c> if no User with the given index was found.
		/// </summary>
		[Description("Returns a Property by numeric Version. Returns null if no User with the given index was found.")]
		[DispId(300005)]
		public Property Item(int Index)
		{
			try
			{
				int i=-1;
				Property obj = null;
				PropertiesEnumerator enumerator = GetEnumerator();
				while(enumerator.MoveNext())
				{
					i++;
					obj = enumerator.Current;
					// Order follows the hashtable's enumeration, not the column order; a negative
					// index, or one at or beyond Count, never matches and ends in null.
					if(i==Index) return obj;
				}
				return null;
			}
			catch(Exception e) {throw new COMTreeException(e);}
		}

		private new PropertiesEnumerator GetEnumerator()
		{
			return new PropertiesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		///Returns a Property by time stamp. Returns <c>null</c> if no Property with the correct property name was found.
		/// </summary>
		[Description("Returns a Property by time stamp. Returns <c>null</c> if no Property with the correct property name was found.")]
		[DispId(300006)]
		public Property ItemByName(string PropertyName)
		{
				try
				{
					if(PropertyName==null) {return null;}

					Property obj=null;
					PropertiesEnumerator enumerator = GetEnumerator();
					while(enumerator.MoveNext())
					{
						obj = enumerator.Current;
						if(obj!=null && obj.PropertyName.ToUpper().Equals(PropertyName.ToUpper()))
						{
							return obj;
						}
					}
					return null;
				}
				catch(Exception e) {throw new COMTreeException(e);}
		}

		internal Property CreateMember(string ColumnName, string Value)
		{
			return new Property(this, ColumnName, Value);
		}
	}
}

using System;
using System.Collections;
using AlnoLix.Tools;
using System.Data;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
    /// <summary>
    ///The collection object for data type SsoRole
    /// </summary> 
	[Guid("8f27b334-8ba4-4fd1-972f-354a31a89aed"), ClassInterface(ClassInterfaceType.AutoDual),
	ComVisible(true), Description("The collection object for data type SsoRole")]
	public class SsoRoles : DataCollectionBase
	{
		/// <summary>
		/// Enumerates collection values directly; each value is expected to be an SsoRole and is
		/// cast to it.
		/// </summary>
		internal class SsoRolesEnumerator
		{
			private IEnumerator baseEnumerator;
			public SsoRolesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();				
			}
			public SsoRole Current
			{
				get 
				{
					object tempobj = baseEnumerator.Current;
					return (SsoRole) tempobj;
                }
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		// Protected constructor
		protected internal SsoRoles(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly) {}

		internal SsoRolesEnumerator GetStrongEnumerator()
		{
			// Every access first checks the time stamp and runs OnAccess, so enumerating can
			// reload or fail before yielding any items.
			CheckTimeStamp();
			OnAccess();
				return new SsoRolesEnumerator(m_Collection.Values.GetEnumerator()) ;
		}

		/// <summary>
		///Returns a SsoRole object by key. the function returns an exception if the key does not exist.
		/// </summary>
		[Description("Returns a SsoRole object by key. the function returns an exception if the key does not exist.")]
		[DispId(50000)]
		public SsoRole ItemByGuid(string key)
		{
			try
			{	
				CheckTimeStamp();
				OnAccess();
				// The string key is parsed as a GUID; a malformed key throws FormatException,
				// which is wrapped like a missing key.
				Object item = m_Collection[new Guid(key)];
				if(item == null) {throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);}
				return (SsoRole)item;
			}
			catch(Exception RetValExc) {throw new COMTreeException(RetValExc);}
		}

		internal SsoRole ItemByGuid(Guid key)
		{
			try
			{	
				CheckTimeStamp();
				OnAccess();
				Object item = m_Collection[key];
				if(item == null) {throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);}
				return (SsoRole)item;
			}
			catch(Exception RetValExc) {throw new COMTreeException(RetValExc);}
		}

		/// <summary>
		///Returns a SsoRole object by numeric index. The function returns null if no SsoRole object with the given index was found.
		/// </summary>
		[Description("Returns a SsoRole object by numeric index. The function returns null if no SsoRole object with the given index was found.")]
		[DispId(50001)]
		public SsoRole Item(int Index)
		{
			try
			{	
				// Walks the values up to Index, so each call is linear; out-of-range indexes give
				// null, not an exception.
				int i=-1;
				SsoRole obj = null;
				SsoRolesEnumerator member = GetStrongEnumerator();
				while(member.MoveNext())
				{
					i++;
					obj = member.Current;
					if(i==Index) return obj;
				}
				return null;
			}
			catch(Exception RetValExc) {throw new COMTreeException(RetValExc);}
		}

		/// <summary>
		///Returns a SsoRole by name. Returns an exception if no SsoRole object with name memberName was found.
		/// </summary>
		[Description("Returns a SsoRole by name. Returns an exception if no SsoRole object with name memberName was found.")]
		[DispId(50002)]
		public SsoRole ItemByName(string memberName)
		{
			try
			{	
				CheckTimeStamp();
				OnAccess();
				SsoRole mem = Name(memberName);
				if(mem == null) {throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);}
				return mem;
			}
			catch(Exception RetValExc) {throw new COMTreeException(RetValExc);}
		}

		/// <summary>
		///Tests if the member with the name is contained in this collection.
		/// </summary>
		[Description("Tests if the member with the name is contained in this collection.")]
		[DispId(50003)]
		public bool ContainsName(string name)
		{
			if (Name(name) == null) return false;
			else return true;
		}

		/// <summary>
		/// Returns the first role whose name matches without regard to case; roles with a null Name
		/// are skipped.
		/// </summary>
		private SsoRole Name(string membername)
		{
			if(membername == null) return null;
			SsoRole mem=null;
			SsoRolesEnumerator member = GetStrongEnumerator();
			while(member.MoveNext())
			{
				mem = member.Current;
				if(mem!=null && mem.Name!= null && mem.Name.ToUpper().Equals(membername.ToUpper())) return mem;
			}
			return null;
		}

		/// <summary>
		///Returns the deleted SsoRoles which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		[DispId(50005),
		Description("Returns the deleted SsoRoles which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoRoles Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
		
				// The trash list is read-only with no parent and shares the root of this
				// collection.
				SsoRoles list = new SsoRoles(null, true);
				list.m_isTrash = true;
				list.SetRoot(this.Root);
				foreach(DictionaryEntry entry in m_trashcan)
				{
					SsoRole obj = (SsoRole)entry.Value;
					if(obj!=null) list.m_Collection.Add(obj.Identification(),obj);
				}

				// When the cached trashcan is empty, it is loaded from the database and cached in
				// m_trashcan; a load failure is only logged, and an empty result returns null.
				if(list.Count==0)
				{
					try
					{
						list.Refresh(true);
						foreach(DataObjectBase obj in list)
						{
							m_trashcan[obj.Identification()] = obj;
						}
					}
					catch(Exception e) {Log.LOG.WriteError(e);}
				}
					
                if(list.Count == 0)return null; else return list;
						
			}
			catch(Exception RetVal_) {throw new COMTreeException(RetVal_);}
		}

		/// <summary>
		///The function is called from the data collection to get the related object type.
		/// </summary>
		[ComVisible(false)]
		public override string ObjectType()
		{
			return "SsoRole";
		}

        internal override string IdentificationColumn()
        {
            return "ID";
        }

		internal override bool IsSsoMember()
		{
				return true;
		}

		// Overriden from base class
		internal override bool MultipleParentType()
		{
			// This collection can have multiple parent object types
				return true;
		}

		// Overriden from base class
		internal override bool CheckoutEnabled()
		{
				return true;
		}

		// This creates the collection's items
		// It is called by base collection load function
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// Identification column text must parse as a GUID, or the row fails to load.
			Guid idx = new Guid(dr[IdentificationColumn()].ToString());
			SsoRole myObj = Root.Factory.CreateSsoRole(idx,this,IsReadOnly);
			if( myObj != null)
			{
				// An object that is valid and checked out keeps its local state and is not
				// overwritten by the row.
				if(!(myObj.IsValid && myObj.IsCheckedout))
				{
					myObj.Refresh(dr);
				}
			}
			// Failures here are swallowed, including a null object from the factory or a missing
			// StampStatus column; the object is then returned without status initialization.
			try
            {
                AlnoLix.ServerAPI.Database.EObjectStatus objStat = (
                    AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				myObj.InitStatus(objStat,false);
				myObj.PostInitialize();
			}
			catch(Exception){}
			
			return myObj;

		}
		
		/// <summary>
		///Create a new SsoRole object and add it to the collection
		/// </summary>
		[Description("Create a new SsoRole object and add it to the collection")]
		[DispId(50010)]
		public SsoRole Add()
		{
			try
			{
				OnAccess();
				SsoRole myObj = null;
				if(!IsReadOnly)
				{
					// Each new member gets a fresh GUID and the Added status, so it is inserted on
					// save rather than updated.
					Guid newidx = System.Guid.NewGuid();
					myObj = Root.Factory.CreateSsoRole(newidx, this, IsReadOnly);
					if(myObj != null)
					{
						myObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New,true);
						// de-serialisation for added objects
						myObj.PostInitialize();
						AddMemberToCollection(myObj);
					}
				}
				else { throw new CollectionIsReadOnlyException(ObjectType()); }
				return myObj;
			}
			catch(Exception RelVal_){throw new COMTreeException(RelVal_);}
		}
	}
}

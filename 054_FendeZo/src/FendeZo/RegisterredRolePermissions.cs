using System;
using System.Collections;
using AlnoLix.Tools;
using System.Data;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
    /// <summary>
    ///The collection object for data type RegisterredRolePermission
    /// </summary> 
	[Guid("5c1f55cc-7416-49af-9de2-0d71a190f0a7"), ClassInterface(ClassInterfaceType.AutoDual),
	ComVisible(true), Description("The collection object for data type RegisterredRolePermission")]
	public class RegisterredRolePermissions : DataCollectionBase
	{
		/// <summary>
		/// Values are cast to RegisterredRolePermission; any other value type throws
		/// InvalidCastException.
		/// </summary>
		internal class RegisterredRolePermissionsEnumerator
		{
			private IEnumerator baseEnumerator;
			public RegisterredRolePermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();				
			}
			public RegisterredRolePermission Current
			{
				get 
				{
					object tempobj = baseEnumerator.Current;
					return (RegisterredRolePermission) tempobj;
                }
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		// Protected constructor
		protected internal RegisterredRolePermissions(DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly) {}

		internal RegisterredRolePermissionsEnumerator GetStrongEnumerator()
		{
			// Checks the time stamp and runs OnAccess before every enumeration.
			CheckTimeStamp();
			OnAccess();
				return new RegisterredRolePermissionsEnumerator(m_Collection.Values.GetEnumerator()) ;
		}

		/// <summary>
		///Returns a RegisterredRolePermission object by key. the function returns an exception if the key does not exist.
		/// </summary>
		[Description("Returns a RegisterredRolePermission object by key. the function returns an exception if the key does not exist.")]
		[DispId(50000)]
		public RegisterredRolePermission ItemByGuid(string key)
		{
			try
			{	
				CheckTimeStamp();
				OnAccess();
				// A malformed GUID string throws and is wrapped in COMTreeException, the same as a
				// missing key.
				Object item = m_Collection[new Guid(key)];
				if(item == null) {throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);}
				return (RegisterredRolePermission)item;
			}
			catch(Exception RetValExc) {throw new COMTreeException(RetValExc);}
		}

		internal RegisterredRolePermission ItemByGuid(Guid key)
		{
			try
			{	
				CheckTimeStamp();
				OnAccess();
				Object item = m_Collection[key];
				if(item == null) {throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);}
				return (RegisterredRolePermission)item;
			}
			catch(Exception RetValExc) {throw new COMTreeException(RetValExc);}
		}

		/// <summary>
		///Returns a RegisterredRolePermission object by numeric index. The function returns null if no RegisterredRolePermission object with the given index was found.
		/// </summary>
		[Description("Returns a RegisterredRolePermission object by numeric index. The function returns null if no RegisterredRolePermission object with the given index was found.")]
		[DispId(50001)]
		public RegisterredRolePermission Item(int Index)
		{
			try
			{	
				// A linear walk in hash table order; an index out of range returns null.
				int i=-1;
				RegisterredRolePermission obj = null;
				RegisterredRolePermissionsEnumerator member = GetStrongEnumerator();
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
		///Returns the deleted RegisterredRolePermissions which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		[DispId(50005),
		Description("Returns the deleted RegisterredRolePermissions which were moved to the trashcan. A checkin empties the trashcan.")]
		public RegisterredRolePermissions Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
		
				RegisterredRolePermissions list = new RegisterredRolePermissions(null, true);
				list.m_isTrash = true;
				list.SetRoot(this.Root);
				foreach(DictionaryEntry entry in m_trashcan)
				{
					RegisterredRolePermission obj = (RegisterredRolePermission)entry.Value;
					if(obj!=null) list.m_Collection.Add(obj.Identification(),obj);
				}

				// Only an empty cached trashcan triggers a database load; load errors are logged,
				// and an empty result returns null, never an empty list.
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
			return "RegisterredRolePermission";
		}

        internal override string IdentificationColumn()
        {
            return "ID";
        }

		internal override bool IsSsoMember()
		{
				return false;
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
			// The identification column must hold GUID text.
			Guid idx = new Guid(dr[IdentificationColumn()].ToString());
			RegisterredRolePermission myObj = Root.Factory.CreateRegisterredRolePermission(idx,this,IsReadOnly);
			if( myObj != null)
			{
				// Checked-out valid objects are not refreshed, so local edits survive a reload.
				if(!(myObj.IsValid && myObj.IsCheckedout))
				{
					myObj.Refresh(dr);
				}
			}
			// Any error while setting the status is swallowed; the object comes back with its
			// status not initialized.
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
		///Create a new RegisterredRolePermission object and add it to the collection
		/// </summary>
		[Description("Create a new RegisterredRolePermission object and add it to the collection")]
		[DispId(50010)]
		public RegisterredRolePermission Add()
		{
			try
			{
				OnAccess();
				RegisterredRolePermission myObj = null;
				if(!IsReadOnly)
				{
					Guid newidx = System.Guid.NewGuid();
					myObj = Root.Factory.CreateRegisterredRolePermission(newidx, this, IsReadOnly);
					if(myObj != null)
					{
						// Must be marked Added before PostInitialize and before it is added to the
						// collection.
						myObj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New,true);
						// Parent = RepositoryRolePermission, attribut RepositoryRolePermission will be set
						if(m_Parent.GetType() == typeof(RepositoryRolePermission)) 
						{
							// The link is set only when the parent type is exactly
							// RepositoryRolePermission; for any other parent type it is left
							// unset. A null m_Parent throws here and is wrapped.
							myObj.RepositoryRolePermission = (RepositoryRolePermission) m_Parent;
						}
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

/*
 * Keeps the SsoRolePermission members of one parent in the base m_Collection, keyed by Guid.
 * CreateMember turns database rows into members, and Add creates new members tied to the parent.
 * Public lookups first call CheckTimeStamp and OnAccess, then find items by Guid or by position in
 * enumeration order. Trashcan builds a separate read-only collection of deleted members.
 * Exceptions from public calls are rethrown wrapped in COMTreeException.
 */
using System;

namespace FendeZo
{
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.ComponentModel.Description("The collection object for data type SsoRolePermission")]
	[System.Runtime.InteropServices.Guid("6c18c749-8340-4a77-8e06-ce643b19856a")]
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
	public class SsoRolePermissions : DataCollectionBase
	{
		protected internal SsoRolePermissions(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}
		
		internal SsoRolePermissionsEnumerator GetStrongEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			
			// Values are already SsoRolePermission objects, not DictionaryEntry pairs, so Current
			// below casts them directly.
			return new SsoRolePermissionsEnumerator(base.m_Collection.Values.GetEnumerator());
		}
		
		internal class SsoRolePermissionsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			
			public SsoRolePermissionsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public SsoRolePermission Current
			{
				get
				{
					object o = baseEnumerator.Current;
					return (SsoRolePermission)o;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		
		[System.Runtime.InteropServices.DispId(50000)]
		[System.ComponentModel.Description("Returns a SsoRolePermission object by key. the function returns an exception if the key does not exist.")	]
		public SsoRolePermission ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				
				// A malformed key makes new Guid throw FormatException. An absent key gives null,
				// which becomes MemberDoesNotExistOrIsNotAccessibleException. Both end up wrapped
				// in COMTreeException.
				object item = m_Collection[new Guid(key)];
				
				if (item == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				
				return (SsoRolePermission)item;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
		
		internal SsoRolePermission ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				
				object item = m_Collection[key];
				
				if (item == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				
				return (SsoRolePermission)item;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
		
		[System.Runtime.InteropServices.DispId(50001)]
		[System.ComponentModel.Description("Returns a SsoRolePermission object by numeric index. The function returns null if no SsoRolePermission object with the given index was found.")	]
		public SsoRolePermission Item(int Index)
		{
			try
			{
				int Current = -1;
				
				SsoRolePermission item = null;
				SsoRolePermissionsEnumerator enumerator = this.GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					Current++;
					item = enumerator.Current;
					
					// An index that is negative or not below the member count returns null.
					if (Current == Index)
						return item;
				}
				return null;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
		
		
		[System.Runtime.InteropServices.DispId(50005)]
		[System.ComponentModel.Description("Returns the deleted SsoRolePermissions which were moved to the trashcan. A checkin empties the trashcan.")	]
		public SsoRolePermissions Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				
				SsoRolePermissions collection;
				// The trash collection has no parent and is read-only, so Add on it throws
				// CollectionIsReadOnlyException.
				collection = new SsoRolePermissions(null, true);
				collection.m_isTrash = true;
				
				collection.SetRoot(Root);
				
				foreach (System.Collections.DictionaryEntry entry in this.m_trashcan)
				{
					SsoRolePermission obj = (SsoRolePermission)entry.Value;
					
					if (obj != null)
					{
						collection.m_Collection.Add(obj.Identification(), obj);
					}
				}
				
				// When the cached trashcan is empty, the collection is loaded by Refresh(true),
				// and the loaded objects are copied back into m_trashcan for later calls.
				if (collection.Count == 0)
				{
					try
					{
						collection.Refresh(true);
						foreach (DataObjectBase obj in collection)
						{
							this.m_trashcan[obj.Identification()] = obj;
						}
					}
					catch (Exception e)
					{
						// Load errors are logged, not thrown, so a failed load returns null like
						// an empty trashcan.
						AlnoLix.Tools.Log.LOG.WriteError(e);
					}
				}
				
				if (collection.Count > 0)
				{
					return collection;
				}
				
				// Callers get null rather than an empty collection.
				return null;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public override string ObjectType()
		{
			return	"SsoRolePermission";
		}
		
		internal override string IdentificationColumn()
		{
			return	"ID";
		}
		
		internal override bool IsSsoMember()
		{
			return true;
		}
		
		internal override bool MultipleParentType()
		{
			return true;
		}

		internal override bool CheckoutEnabled()
		{
			return	true;
		}

		internal DataObjectBase Parent
		{
			get
			{
				return m_Parent;
			}
		}
		
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			Guid Ident = new Guid(dr[IdentificationColumn()].ToString());
			SsoRolePermission Ret = Root.Factory.CreateSsoRolePermission(Ident, this, IsReadOnly);
			if (Ret != null)
			{
				// A member that is valid and checked out keeps its local values; the row is
				// applied only to invalid or not checked-out members.
				if (!Ret.IsValid || !Ret.IsCheckedout)
				{
					Ret.Refresh(dr);
				}
			}
			try
			{
				// A missing or non-numeric StampStatus throws here and is swallowed, skipping
				// InitStatus and PostInitialize. A null Ret also ends here and is returned as
				// null.
				AlnoLix.ServerAPI.Database.EObjectStatus s = (AlnoLix.ServerAPI.Database.EObjectStatus)(Convert.ToInt32(dr["StampStatus"]));
				Ret.InitStatus(s, false);
				Ret.PostInitialize();
			}
			catch (Exception)
			{}
			return Ret;
		}
		
		[System.Runtime.InteropServices.DispId(50010)]
		[System.ComponentModel.Description("Create a new SsoRolePermission object and add it to the collection")	]
		public SsoRolePermission Add()
		{
			try
			{
				this.OnAccess();

				SsoRolePermission Created = null;
				if (!IsReadOnly)
				{
					Guid Identification = Guid.NewGuid();
					SsoRolePermission obj = Root.Factory.CreateSsoRolePermission(Identification, this, IsReadOnly);
					if (obj != null)
					{
						obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
						
						// The parent type must match exactly, so a subclass of SsoPermission or
						// SsoRole is not linked.
						if (m_Parent.GetType() == typeof(SsoPermission))
						{
							obj.SsoPermission = (SsoPermission)m_Parent;
						}

						if (m_Parent.GetType() == typeof(SsoRole))
						{
							obj.SsoRole = (SsoRole)m_Parent;
						}

						obj.PostInitialize();
						this.AddMemberToCollection(obj);
						Created = obj;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				// Null when the factory returns no object.
				return Created;
			}
			catch (Exception e)
			{
				throw new COMTreeException(e);
			}
		}
	}
}

using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using AlnoLix.ServerAPI.Connect;
using AlnoLix.ServerAPI.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace  AlnoLix_ComTree60
{
	/// Collectionclass <c>AleaRoleAuthorizationObjects</c>
	/// <summary>
	/// Model Role specific authentication object user or group
	/// </summary>
	[Guid("115ceeb3-34d6-4e7e-9f93-0e36a98d54ad")]
	[Description("The collection object for data type AleaRoleAuthorizationObject")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class  AleaRoleAuthorizationObjects : DataCollectionBase
	{
		/// AleaRoleAuthorizationObjects constructor
		/// <param name="Parent"> the parent object</param>
		/// <param name="ReadOnly"> defines wether collection and all members will be accessed read-only</param>
		protected internal AleaRoleAuthorizationObjects(DataObjectBase Parent, bool ReadOnly) : 
			base(Parent, ReadOnly)
		{
		}

		/// GetStrongEnumerator
		internal AleaRoleAuthorizationObjectsEnumerator GetStrongEnumerator()
		{
			// Checks the timestamp before enumerating, as the other accessors do.
			CheckTimeStamp();
			OnAccess();
			return (new AleaRoleAuthorizationObjectsEnumerator(m_Collection.Values.GetEnumerator()));
		}

		#region Class methods

		/// <summary>
		/// Returns a AleaRoleAuthorizationObject object by key. the function returns an exception if the key does not exist.
		/// </summary>
		/// <param name="key">The IDentification parameter referrs to the GUID of the wanted data object</param>
		[DispId(50000)]
		[Description("Returns a AleaRoleAuthorizationObject object by key. the function returns an exception if the key does not exist.")]
		public FendeZo.AleaRoleAuthorizationObject ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// The string key must parse as a GUID. A parse failure surfaces wrapped in
				// COMTreeException.
				object m = m_Collection[new System.Guid(key)];
				// A missing key throws, so ItemByGuid never returns null.
				if (m == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				else
				{
					return (AleaRoleAuthorizationObject)m;
				}
			}
			catch (System.Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}

		/// ItemByGuid
		internal FendeZo.AleaRoleAuthorizationObject ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				object m = m_Collection[key];
				if (m == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				else
				{
					return (AleaRoleAuthorizationObject)m;
				}
			}
			catch (System.Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}

		/// <summary>
		/// Returns a AleaRoleAuthorizationObject object by numeric index. The function returns null if no AleaRoleAuthorizationObject object with the given index
		/// was found.
		/// </summary>
		/// <param name="Index">int containing the index</param>
		[DispId(50001)]
		[Description("Returns a AleaRoleAuthorizationObject object by numeric index. The function returns null if no AleaRoleAuthorizationObject object with the given index was found.")]
		public FendeZo.AleaRoleAuthorizationObject Item(int Index)
		{
			try
			{
				// The index is zero-based over the dictionary's value order, with a linear walk.
				// An out-of-range index returns null.
				int i = -1;
				AleaRoleAuthorizationObject m = null;
				AleaRoleAuthorizationObjectsEnumerator enumerator = this.GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					i++;
					m = enumerator.Current;
					if (i == Index) return (m);
				}
				return (null);
			}
			catch (System.Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}

		/// <summary>
		/// Returns the deleted AleaRoleAuthorizationObjects which were moved to the trashcan. A checkin empties the trashcan.
		/// </summary>
		[Description("Returns the deleted AleaRoleAuthorizationObjects which were moved to the trashcan. A checkin empties the trashcan.")]
		[DispId(50005)]
		public AleaRoleAuthorizationObjects Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// The trash view has no parent, is read-only, is flagged as trash and shares this
				// Root.
				AleaRoleAuthorizationObjects collection =
					new AleaRoleAuthorizationObjects(null, true);
				collection.m_isTrash = true;
				collection.SetRoot(Root);
				foreach (System.Collections.DictionaryEntry dict in m_trashcan)
				{
					AleaRoleAuthorizationObject obj = ((AleaRoleAuthorizationObject)(dict.Value));
					if (obj != null)
					{
						collection.m_Collection.Add(obj.Identification(), obj);
					}
				}
				// The server is asked only when the local trashcan is empty. Fetched items are
				// cached into m_trashcan. Server errors are logged and leave the view empty.
				if (collection.Count == 0)
				{
					try
					{
						// try to get it from server
						collection.Refresh(true);
						foreach (DataObjectBase obj in collection)
						{
							m_trashcan[obj.Identification()] = obj;
						}
					}
					catch (Exception e)
					{
						LOG.WriteError(e);
					}
				}
				// An empty trashcan returns null, not an empty collection.
				if (collection.Count > 0)
				{
					return (collection);
				}
				else
				{
					return (null);
				}
			}
			catch (System.Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}

        #endregion
	
		#region DataCollection Members

		/// ObjectType
		[ComVisible(false)]
		public override string ObjectType()
		{
			// The server type string is ModelRoleAuthorizationObject, not the class name.
			return "ModelRoleAuthorizationObject";
		}

		/// IdentificationColumn
		/// <value>contains the name of the main key column</value>
		internal override string IdentificationColumn()
		{
			return ("ID");
		}

		/// IsSsoMember - Identifies wether this kernel Object is a SingleSignon authentication object
		internal override bool IsSsoMember()
		{
			return (false);
		}

		/// MultipleParentType
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// CheckoutEnabled 
		internal override bool CheckoutEnabled()
		{
			return (true);
		}

		/// CreateMember
		/// <param name="dr"> Datarow result of database query</param>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			System.Guid key = new System.Guid(dr[IdentificationColumn()].ToString());
			AleaRoleAuthorizationObject obj = Root.Factory.CreateAleaRoleAuthorizationObject(key, this, IsReadOnly);
			if (obj != null)
			{
				// A valid checked-out object is not refreshed from the row, so its local edits
				// survive a reload.
				if (obj.IsValid == false || obj.IsCheckedout == false)
				{
					obj.Refresh(dr);
				}
			}
			try
			{
				// If StampStatus is missing or not numeric, the object is returned without its
				// status or PostInitialize.
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status, false);
				obj.PostInitialize();
			}
			catch (Exception)
			{
			}
			return (obj);
		}

		#endregion
	
		#region COM interface members

		[DispId(50010)]
		[Description("Create a new AleaRoleAuthorizationObject object and add it to the collection")]
		public FendeZo.AleaRoleAuthorizationObject Add()
		{
			try
			{
				OnAccess();
				AleaRoleAuthorizationObject obj = null;
				// A read-only collection throws instead of adding.
				if (!IsReadOnly)
				{
					System.Guid key = Guid.NewGuid();
					AleaRoleAuthorizationObject m = Root.Factory.CreateAleaRoleAuthorizationObject(key, this, IsReadOnly);
					if (m != null)
					{
						// The object is marked new before AleaRole is assigned, and PostInitialize
						// runs only after that.
						m.InitStatus(EObjectStatus.New, true);
						
						// This is an exact type match. The parent link is set only when the parent
						// is an AleaRole itself.
						if (m_Parent.GetType() == typeof(FendeZo.AleaRole))
						{
							m.AleaRole = (FendeZo.AleaRole)m_Parent;
						}
						
						m.PostInitialize();
						AddMemberToCollection(m);
						obj = m;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				return (obj);
			}
			catch (System.Exception exp)
			{
				throw new COMTreeException(exp);
			}
		}

		#endregion
		internal class AleaRoleAuthorizationObjectsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			public AleaRoleAuthorizationObjectsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return (baseEnumerator.MoveNext());
			}

			public AleaRoleAuthorizationObject Current
			{
				get
				{
					object o1 = baseEnumerator.Current;
					return ((AleaRoleAuthorizationObject)o1);
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}

using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Container collection class for exactly the same tree element leaf class
	/// </summary>
	public class ModelRegisterredRolePermissions : DataCollectionBase
	{
		/// <summary>
		/// Constructor for a new ModelRegisterredRolePermissions element
		/// </summary>
		/// <param name="Parent">Reference to the parent ModelRegisterredRolePermissions object</param>
		/// <param name="ReadOnly">Flag if the data for the ModelRegisterredRolePermissions instance are readonly</param> 
		protected internal  ModelRegisterredRolePermissions(DataObjectBase Parent,bool ReadOnly) : base (Parent,ReadOnly)
		{}
		/// <summary>
		/// Indexer for the <see cref="ModelRegisterredRolePermission"/> class by providing the unique ID Guid.
		/// </summary>
		/// <remarks>
		/// For an example to access or modify a given <see cref="ModelRegisterredRolePermission"/> object within the collection, call <<i>my ModelRegisterredRolePermission object</i>>.ModelRegisterredRolePermissions[<i>my Guid ID</i>].
		///</remarks>
		public ModelRegisterredRolePermission this[System.Guid key]
		{
			get
			{
				// Both checks run before the dictionary lookup, so the lookup sees a collection
				// brought up to date rather than a stale cache.
				CheckTimeStamp();
				OnAccess();
				object Obj = m_diction[key];
				// With IndexerThrowsException off on the root, an unknown Guid yields null rather
				// than an exception, so callers must check for null.
				if(Obj == null && this.Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
				return(ModelRegisterredRolePermission) Obj;

			}
		}
		/// <summary>
		/// Indexer for the <see cref="ModelRegisterredRolePermission"/> class by providing the datasets array position in the set, independant from sort order.
		/// </summary>
		/// <remarks>
		/// <para><b>IMPORTANT:</b> Do only use this for iterating all members. If you want to access a single object by its index, please use the primary key (Guid) based get indexer instead.</para>
		/// For an example to access or modify a given <see cref="ModelRegisterredRolePermission"/> object within the collection, call <<i>my ModelRegisterredRolePermission object</i>>.ModelRegisterredRolePermissions[<i>my integer Index</i>].
		///</remarks>
		public ModelRegisterredRolePermission this[int Index]
		{
			get
			{
                int i = -1;
                ModelRegisterredRolePermission obj = null;
                // Without an order list, the position follows dictionary enumeration order, which
                // is not a sort order, and each call walks from the start, so a loop over all
                // indexes costs quadratic time.
                if (m_orderlist == null)
				{
                    foreach (ModelRegisterredRolePermission item in this)
					{
						i++;
						obj = item;
						if(i == Index)
							return(obj);

					}
				}
				else
				{
					// Asking past the end of the order list first appends every cached member not
					// yet listed, with keys that continue the count, so members added after the
					// list was built become reachable by position.
					if(Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase) entry.Value;
							System.Guid ID = member.Identification();
							if(!m_orderlist.ContainsValue(ID))
								m_orderlist.Add(m_orderlist.Count,member.Identification());
						}
					}
					// An index still out of range, including a negative one, falls through to null
					// instead of throwing.
					if(Index < m_orderlist.Count)
						return(this[m_orderlist[Index]]);
				}
				return null;
			}
		}

		/// <returns>
		/// GetEnumeratorsynamic Enumerator type
		/// </returns>
		/// <remarks>This GetEnumeratoris used to execute a foreach
		/// ModelRegisterredRolePermissions collection.</remarks>
		public ModelRegisterredRolePermissionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			// The base enumerator yields DictionaryEntry pairs; this wrapper unpacks the value so
			// foreach gets typed members.
			return new ModelRegisterredRolePermissionsEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Class to iterate over a collection in a foreach loop
		/// </summary>
		public class ModelRegisterredRolePermissionsEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			/// <summary>
			/// Constructor obtaining an IEnumerator type
			/// </summary>
			/// <param name="baseEnum">New object of type IEnumerator</param>
			public ModelRegisterredRolePermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			/// <summary>
			/// Move to the next element in the collection
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// Return the current ModelRegisterredRolePermission
			/// </summary>
			public ModelRegisterredRolePermission Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					// Casts each entry's Value, so the underlying dictionary must hold only
					// ModelRegisterredRolePermission values.
					return(ModelRegisterredRolePermission) ((DictionaryEntry)obj).Value;

				}
			}
			/// <summary>
			/// Reset to the start of the collection
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		/// <summary>
		/// Returns the trashcan container of a collection (internal Cache cleanup method)
		/// </summary>
		/// <returns>Collection derived from trashcan</returns>
		/// <remarks>Only metadata functionality to cleanup the internal cache
		/// from deleted objects containing a Version for checkoutenabled objects</remarks>
		public ModelRegisterredRolePermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view has no parent and is read only, so Add on it always throws
			// CollectionIsReadOnlyException.
			ModelRegisterredRolePermissions obj = new ModelRegisterredRolePermissions(null,true);
			obj.m_isTrash = true;
			obj.Root(this.Root());
			// Copying the where clause lets the Refresh below reload deleted rows with the same
			// filter as this collection.
			obj.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry entry in m_trashcan)
			{
				ModelRegisterredRolePermission newob = (ModelRegisterredRolePermission) entry.Value;
				// Null entries in the trashcan are skipped rather than copied into the view.
				if(newob!=null) obj.m_diction.Add(newob.Identification(),newob);
			}
			// Only when the cached trashcan is empty is the database read; the rows found are
			// written back into this collection's trashcan so the next call is served from cache.
			// A failed read is logged and treated as empty.
			if(obj.Count == 0 ) {try {obj.Refresh(true);foreach(DataObjectBase data in obj) m_trashcan[data.Identification()] = data;}catch(Exception e){LOG.WriteError(e);}}	
			// An empty trash comes back as null, not as an empty collection.
			if(obj.Count == 0 ) return null;
			return  obj;
		}

		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.ObjectType">DataCollectionBase.ObjectType</see>)</i> Gets the object type name. 
		/// </summary>
		/// <returns>String value of Type</returns>
		public override string ObjectType()
		{
			// MetaInformation
			return "RegisterredModelRolePermission";
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.IdentificationColumn">DataCollectionBase.IdentificationColumn</see>)</i> Gets the name of the database column for member IDs.
		/// </summary>
		/// <returns>String value of Type</returns>
		internal override string IdentificationColumn()
		{
			// MetaInformation
			return  "ID";
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.IsSsoMember">DataCollectionBase.IsSsoMember</see>)</i> Gets the sso flag of a ModelRegisterredRolePermissions member.
		/// </summary>
		/// <returns>Info of sso flag. By default is true the sso flag.</returns>
		internal override bool IsSsoMember()
		{
			// MetaInformation
			return false;
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.MultipleParentType">DataCollectionBase.MultipleParentType</see>)</i> Has the collection a multiple parent type
		/// </summary>
		internal override bool MultipleParentType()
		{
			// MetaInformation
			return true;  
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.CheckoutEnabled">DataCollectionBase.CheckoutEnabled</see>)</i> Is the flag for checkout available or not
		/// </summary>
		internal override bool CheckoutEnabled() 
		{
			// MetaInformation
			return true;  
		}
		/// <summary>
		/// <i>(Overrides <see cref="AlnoLix.Tree.DataCollectionBase.CreateMember">DataCollectionBase.CreateMember()</see>)</i> Creates a new ModelRegisterredRolePermission object
		/// </summary>
		/// <param name="dr">dataset with all informations for the new member</param>
		/// <remarks>Note: This creator method is only called when initation all members of collection!</remarks>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold a Guid string; any other value throws here, before the
			// member is created.
			System.Guid id = new System.Guid(dr[IdentificationColumn()].ToString());
		    ModelRegisterredRolePermission modelRegisterredRolePermission = this.Root().Factory.CreateModelRegisterredRolePermission(id,this,this.IsReadOnly) ;
			// A member already valid or checked out is kept as it is, so local edits are not
			// overwritten by the row.
			if(modelRegisterredRolePermission != null && !modelRegisterredRolePermission.IsValid && !modelRegisterredRolePermission.IsCheckedout )
				modelRegisterredRolePermission.Refresh(dr);
			// A missing or non-numeric StampStatus column is swallowed, which leaves status and
			// PostInitialize unapplied while the member is still returned.
			try
			{
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				modelRegisterredRolePermission.InitStatus(status,false);
				modelRegisterredRolePermission.PostInitialize();
			}
			catch(Exception )
			{}
			return modelRegisterredRolePermission;
		}
		/// <summary>
		/// Add a new ModelRegisterredRolePermission tree object to the collection with a new ID.
		/// </summary>
		/// <remarks>
		///This Add() method creates a new object of type ModelRegisterredRolePermission in your application and returns it. Do not use the new operator to obtain the object, 
		///because this allows not to initialize the needed DataSet structures and will result in NullReferenceExceptions. 
		///
		///This version of Add() creates the new object with a new identification ID. Use the Add(Guid id) overload to create an object with a
		///predefined ID
		/// <example>
		///<code> 
		///ModelRegisterredRolePermission obj = modelrolepermission.ModelRegisterredRolePermissions.Add();
		/////Access new object to modify members here
		///obj.Update();
		///</code>
		/// </example> 
		///
		/// You will have to call Update() to store a new object in the database and you can rely on UnitOfWork.Commit() to call all neccessary updates for you.
		///</remarks>
		public ModelRegisterredRolePermission Add()
		{
			return Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Add a new ModelRegisterredRolePermission tree object to the collection (supports predefined IDs)
		/// </summary>
		/// <param name="id">Enforces a new object to be created with exactly the ID that is provided instead of creating a new ID</param>
		/// <remarks>
		///This Add() method creates a new object of type ModelRegisterredRolePermission in your application and returns it. Do not use the new operator to obtain the object, 
		///because this allows not to initialize the needed DataSet structures and will result in NullReferenceExceptions. 
		///
		///This version of Add() creates the new object with a predefined ID as provided. Use the Add() overload to create an object with a
		///new ID
		/// <example>
		///<code> 
		///ModelRegisterredRolePermission obj = modelrolepermission.ModelRegisterredRolePermissions.Add(Guid.NewGuid);
		/////Access new object to modify members here
		///obj.Update();
		///</code>
		/// </example> 
		///
		/// You will have to call Update() to store a new object in the database and you can rely on UnitOfWork.Commit() to call all neccessary updates for you.
		///</remarks>
		public ModelRegisterredRolePermission Add(System.Guid id)
		{
			OnAccess();
			ModelRegisterredRolePermission newobj = null;
			// The read-only check comes before the factory call, so a read-only collection never
			// creates an object.
			if(!this.IsReadOnly)
			{
                ModelRegisterredRolePermission modelRegisterredRolePermission = this.Root().Factory.CreateModelRegisterredRolePermission(id,this,this.IsReadOnly);
				if(modelRegisterredRolePermission != null)
				{
					modelRegisterredRolePermission.InitStatus(EObjectStatus.New,true);
                    // The back reference is set only when the parent is a ModelRolePermission;
                    // under any other parent type the new member is left without it.
                    if (m_Parent is ModelRolePermission)
                        modelRegisterredRolePermission.ModelRolePermission = (ModelRolePermission)m_Parent;
                    modelRegisterredRolePermission.PostInitialize();
					// The member is only held in memory until Update or UnitOfWork.Commit stores
					// it.
					AddMemberToCollection(modelRegisterredRolePermission);
					newobj = modelRegisterredRolePermission;
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());
			// Null when the factory returned no object.
			return newobj;
		}
	} // end of ModelRegisterredRolePermissions
}

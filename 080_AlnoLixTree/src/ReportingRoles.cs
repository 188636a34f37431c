/*
 * Typed collection of role objects over DataCollectionBase. It adds lookup by Guid, by position
 * and by case-insensitive name, a typed enumerator, retrieval of trashed members, and creation of
 * members. Every public accessor calls CheckTimeStamp and OnAccess before touching the underlying
 * dictionary. Members come either from database rows through CreateMember or from Add; both go
 * through the root's factory and then PostInitialize.
 */
using System;
using System.Data;
using System.Collections;
using System.ComponentModel;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;


namespace AlnoLix.Tree
{
	public class ReportingRoles: DataCollectionBase 
	{

		#region Constructor

		protected internal ReportingRoles(DataObjectBase Parent, bool ReadOnly) : 
			base(Parent, ReadOnly) {

		}

		#endregion



		#region Properties

		
	    new public ReportingRole this[System.Guid key] 
		{
			get 
			{
				CheckTimeStamp();

				OnAccess();
				// A missing key yields null unless the root is set to make indexers throw.
				object retval = m_diction[key];
				if(retval == null && Root().IndexerThrowsException ){
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ReportingRole)retval;			
			}

		}

		
		new public ReportingRole this[int Index] 
		{
			get 
			{
				int count = -1;
				ReportingRole obj = null;
				// Without an order list, the position follows dictionary enumeration order.
				if(m_orderlist == null){
					ReportingRolesEnumerator enumerator = GetEnumerator();
					while (enumerator.MoveNext())
					{
						count++;
						obj = enumerator.Current;
						if(count == Index){
							return obj;
						}
					}
				}
				else
				{

					// When the index is past the order list, every member not yet listed is
					// appended, keyed by the next position. For example, with 3 listed and 5 held,
					// index 4 appends the other two at positions 3 and 4 and returns the second of
					// them.
					if(Index >= m_orderlist.Count){
						foreach(System.Collections.DictionaryEntry entry in m_diction){
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid memberID = member.Identification();
							if(!m_orderlist.ContainsValue(memberID)){
								m_orderlist.Add(m_orderlist.Count,member.Identification());
							}
						}
					}


					if (Index < m_orderlist.Count){
						Guid ID = m_orderlist[Index];
						// The member is resolved through the Guid indexer, so a missing one may
						// throw there.
						return this[ID];
					}
				}

				return null;			
			}

		}


		public new ReportingRolesEnumerator GetEnumerator() 
		{
			CheckTimeStamp();

			OnAccess();
			return new ReportingRolesEnumerator( base.GetEnumerator() );
		}

		public new ReportingRoles RummageTrashcan()
		{
			CheckTimeStamp();

			OnAccess();
			// The trash view is parentless and read-only, shares this collection's root and
			// filter, and is filled from the non-null cached trashcan entries.
			ReportingRoles col = new ReportingRoles(null, true);
			col.m_isTrash = true;
			col.Root(Root());
			col.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry entry in m_trashcan){
				ReportingRole obj = (ReportingRole) entry.Value;
				if(obj != null){
					col.m_diction.Add(obj.Identification() ,obj);
				}
			
			}

			// If nothing is cached, the trash is loaded, and the loaded members are written back
			// into m_trashcan so the next call reuses them. Load errors are only logged, and an
			// empty result is returned as null.
			if (col.Count == 0 ){
				try {
					col.Refresh(true);
					foreach (DataObjectBase obj in col) {
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch(System.Exception ex){
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}

			if (col.Count == 0 ) 
				return null;

			return col;
		}


		public new ReportingRole this[string memberName]
		{
			get 
			{
				CheckTimeStamp();

				OnAccess();
				ReportingRole retval = Name(memberName);
				if(retval == null && Root().IndexerThrowsException ){
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return retval;			
			}
		}

		public bool ContainsName(string name) 
		{
			return ! (Name(name) == null);
		}


		private ReportingRole Name(string membername) 
		{
			if(membername == null) 
				return null;
			ReportingRole retval = null;
			ReportingRolesEnumerator enumerator = GetEnumerator() ;
			while(enumerator.MoveNext()) {
				retval = enumerator.Current;
				// Both names are upper-cased, so "Admin" matches "ADMIN". Members with a null name
				// are skipped, and the first match wins.
				if(retval != null && retval.Name != null)
					if(retval.Name.ToUpper().Equals(membername.ToUpper()))
						return retval;

			}

			return null;
		}





		public new class ReportingRolesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
	
			public ReportingRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
	
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
	
			public ReportingRole Current
			{
				get {
					object retval = baseEnumerator.Current;
					return (ReportingRole)((DictionaryEntry)retval).Value;					
				}
			}
	
			public void Reset() {
				baseEnumerator.Reset();
			}

		}
		

		#endregion




		#region db related
		public override string ObjectType() 
		{
			return "ProjectOrModelRole";
		}

		
		internal override string IdentificationColumn() 
		{
			return "ID";
		}


		internal override bool IsSsoMember() 
		{
			return false;
		}


		internal override bool MultipleParentType() 
		{
			return true;
		}

		internal override bool CheckoutEnabled() 
		{
			return true;
		}

		#endregion

		
		#region FactoryFunctions
		protected internal override DataObjectBase CreateMember(DataRow dr) 
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ReportingRole retval = Root().Factory.CreateReportingRole(id, this, IsReadOnly);
			// Only an object that is neither valid nor checked out is filled from the row, so a
			// loaded or checked-out instance returned by the factory keeps its state.
			if (retval != null && !retval.IsValid && !retval.IsCheckedout) {
				retval.Refresh(dr);
			}


			try {
				// The status comes from the StampStatus column as an integer. Any exception here,
				// including one from PostInitialize, is ignored, and the member is still returned.
				EObjectStatus objStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				retval.InitStatus(objStatus, false);

				retval.PostInitialize();
			}
			catch (Exception ){
				
			}

			return retval;
		}





		new public ReportingRole Add()
		{
			return Add(Guid.NewGuid());
		}

		new public ReportingRole Add( Guid id )
		{
			OnAccess();

			ReportingRole retval = null;
			// A read-only collection throws. A null factory result returns null without adding
			// anything.
			if(!IsReadOnly) {


				ReportingRole newProjectOrModelRole = Root().Factory.CreateReportingRole(id,this, IsReadOnly);

				if (newProjectOrModelRole != null) {
					newProjectOrModelRole.InitStatus(EObjectStatus.New, true);
					// Links the new role to its parent only when the collection's parent is a
					// Reporting.
					if(m_Parent is Reporting)
						newProjectOrModelRole.Reporting = (Reporting)m_Parent;
					
					newProjectOrModelRole.PostInitialize();
					AddMemberToCollection(newProjectOrModelRole);
					retval = newProjectOrModelRole;
				}
			}
			else {
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return retval;
		}


		#endregion FactoryFunctions



	}

}

/*
 * Typed collection of reporting script language objects over DataCollectionBase. Members can be
 * looked up by Guid, by position, by case-insensitive name, or by an EReportingScriptLanguage
 * value mapped to a fixed Guid. Accessors call CheckTimeStamp and OnAccess first. Members are
 * created from rows by CreateMember or anew by Add, each through the root's factory followed by
 * PostInitialize. Checkout is reported as disabled for this collection.
 */
using System;
using System.Data;
using System.Collections;
using System.ComponentModel;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;


namespace AlnoLix.Tree
{
	public class ReportingScriptLanguages: DataCollectionBase 
	{

		#region Constructor

		protected internal ReportingScriptLanguages(DataObjectBase Parent, bool ReadOnly) : 
			base(Parent, ReadOnly) {

		}

		#endregion



		#region Properties

		
	    new public ReportingScriptLanguage this[System.Guid key] 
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
				return (ReportingScriptLanguage)retval;			
			}

		}

		
		new public ReportingScriptLanguage this[int Index] 
		{
			get 
			{
				int count = -1;
				ReportingScriptLanguage obj = null;
				// Without an order list, position follows dictionary enumeration order; a negative
				// or too large index falls through to null.
				if(m_orderlist == null){
					ReportingScriptLanguagesEnumerator enumerator = GetEnumerator();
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

					// An index past the order list first appends every unlisted member, keyed by
					// the next free position. For example, with 2 listed and 4 held, index 3
					// appends the other two at positions 2 and 3 and returns the second of them.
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
						return this[ID];
					}
				}

				return null;			
			}

		}


		public new ReportingScriptLanguagesEnumerator GetEnumerator() 
		{
			CheckTimeStamp();

			OnAccess();
			return new ReportingScriptLanguagesEnumerator( base.GetEnumerator() );
		}

		public new ReportingScriptLanguages RummageTrashcan()
		{
			CheckTimeStamp();

			OnAccess();
			// The trash view is parentless and read-only, uses this collection's root and filter,
			// and is filled from the non-null cached trashcan entries.
			ReportingScriptLanguages col = new ReportingScriptLanguages(null, true);
			col.m_isTrash = true;
			col.Root(Root());
			col.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry entry in m_trashcan){
				ReportingScriptLanguage obj = (ReportingScriptLanguage) entry.Value;
				if(obj != null){
					col.m_diction.Add(obj.Identification() ,obj);
				}
			
			}

			// With nothing cached, the trash is loaded and copied back into m_trashcan for later
			// calls. Failures are logged only, and an empty trash is returned as null rather than
			// as an empty collection.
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


		public new ReportingScriptLanguage this[string memberName]
		{
			get 
			{
				CheckTimeStamp();

				OnAccess();
				ReportingScriptLanguage retval = Name(memberName);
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


		private ReportingScriptLanguage Name(string membername) 
		{
			if(membername == null) 
				return null;
			ReportingScriptLanguage retval = null;
			ReportingScriptLanguagesEnumerator enumerator = GetEnumerator() ;
			while(enumerator.MoveNext()) {
				retval = enumerator.Current;
				// The comparison upper-cases both sides, so it ignores case. Members with a null
				// name are skipped, and the first match is returned.
				if(retval != null && retval.Name != null)
					if(retval.Name.ToUpper().Equals(membername.ToUpper()))
						return retval;

			}

			return null;
		}





		public new class ReportingScriptLanguagesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
	
			public ReportingScriptLanguagesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
	
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
	
			public ReportingScriptLanguage Current
			{
				get {
					object retval = baseEnumerator.Current;
					return (ReportingScriptLanguage)((DictionaryEntry)retval).Value;					
				}
			}
	
			public void Reset() {
				baseEnumerator.Reset();
			}

		}
		

	    public ReportingScriptLanguage this[EReportingScriptLanguage enumKey] 
		{
			get 
			{
				// Maps the enum value to its Guid through ReportingScriptLanguage.GetEnumID and
				// then uses the Guid indexer, so a missing entry behaves as it does there.
				System.Guid id = ReportingScriptLanguage.GetEnumID(enumKey);
				return this[id];	
			}
		}

		#endregion




		#region db related
		public override string ObjectType() 
		{
			return "ReportingScriptLanguage";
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
			return false;
		}

		#endregion

		
		#region FactoryFunctions
		protected internal override DataObjectBase CreateMember(DataRow dr) 
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ReportingScriptLanguage retval = Root().Factory.CreateReportingScriptLanguage(id, this, IsReadOnly);
			// Only an object that is neither valid nor checked out is filled from the row; an
			// already loaded or checked-out instance from the factory keeps its state.
			if (retval != null && !retval.IsValid && !retval.IsCheckedout) {
				retval.Refresh(dr);
			}


			try {
				// Status is not read from the row: every member gets default(EObjectStatus), the
				// enum's zero value. Exceptions from status setup or PostInitialize are ignored,
				// and the member is still returned.
				EObjectStatus objStatus = default(EObjectStatus);
				retval.InitStatus(objStatus, false);

				retval.PostInitialize();
			}
			catch (Exception ){
				
			}

			return retval;
		}





		new public ReportingScriptLanguage Add()
		{
			return Add(Guid.NewGuid());
		}

		new public ReportingScriptLanguage Add( Guid id )
		{
			OnAccess();

			ReportingScriptLanguage retval = null;
			// A read-only collection throws CollectionIsReadOnlyException. A null factory result
			// returns null and adds nothing.
			if(!IsReadOnly) {


				ReportingScriptLanguage newProjectOrModelScriptLanguage = Root().Factory.CreateReportingScriptLanguage(id,this, IsReadOnly);

				if (newProjectOrModelScriptLanguage != null) {
					// New members get no parent link here, only the New status and PostInitialize
					// before being stored under their Guid.
					newProjectOrModelScriptLanguage.InitStatus(EObjectStatus.New, true);
					newProjectOrModelScriptLanguage.PostInitialize();
					AddMemberToCollection(newProjectOrModelScriptLanguage);
					retval = newProjectOrModelScriptLanguage;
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

/*
 * Two types that model the change history of a preferred-role link between a project or model, an
 * authorization object and a role. The histories collection asks the database for the history rows
 * of its parent object. It builds one entry per row through the root's factory and keys the
 * entries by stamp version. CreateMember fills only the stamp of each entry from the row. Its four
 * Guid values are read later: each getter calls GetMembers while Loaded is false.
 */
using System;
using AlnoLix.Tools;
using System.Collections;

namespace AlnoLix.Tree
{
    public class ReportingPreferredRoleHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		private Guid m_IDAuthorizationObject;
		private Guid m_IDRole;


		internal ReportingPreferredRoleHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// Reads the four Guid columns of a history row through DWConvertion.ToGuid.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
        }


		public Guid ID
		{

			get
			{
				// Loaded and GetMembers come from HistoryBase. The same check guards all four
				// getters, so the first read of any of them triggers the load.
				if(!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		public Guid IDProjectOrModel
		{

			get
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_IDProjectOrModel;
			}
		}
		public Guid IDAuthorizationObject
		{

			get
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_IDAuthorizationObject;
			}
		}
		public Guid IDRole
		{

			get
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_IDRole;
			}
		}

	}
    public class ReportingPreferredRoleHistories : DictionaryBase
	{


		/// <summary>
		/// Points at this instance, giving the IDictionary view of the inherited hashtable.
		/// </summary>
		IDictionary m_diction;
		Root m_Root;
		DataObjectBase m_Parent;

		#region Construtor

		internal ReportingPreferredRoleHistories()
		{
			m_diction = this;
        }

        public Boolean Contains(Int64 key)
        {
            return m_diction.Contains(key);
        }

        #endregion

        public void Clear()
		{
		}

		/// <summary>
		/// Parent is replaced only when a non-null one is given. Loading happens only while the
		/// collection is empty, so a second Init does not add duplicate entries.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;

			if(Parent != null)
				m_Parent = Parent;

			InitializeCollection();
		}

		protected virtual Boolean InitializeCollection()
		{

			if(Count == 0)
			{
				GetMembers();
				return true;
			}

			return false;
		}


		void GetMembers()
		{
			try
			{
				// The parent's identification is upper-cased before it is passed to the query.
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
		
				ReportingPreferredRoleHistory member;

				foreach(System.Data.DataRow dr in dt.Rows)
				{

					member = CreateMember(dr);

					if(member != null)
					{
						AddMemberToCollection(member);
					}
				}
			}
			catch(Exception e)
			{
				throw e;
			}

		}

		internal void AddMemberToCollection(ReportingPreferredRoleHistory Obj)
		{
			// Entries are keyed by StampVersion; a repeated version makes the hashtable Add throw.
			m_diction.Add (Obj.StampVersion, Obj);
		}

        /// <summary>
        /// Position follows the hashtable's enumeration order, which is not insertion order. An
        /// index outside the range returns null.
        /// </summary>
        public ReportingPreferredRoleHistory this[Int32 index]
		{

			get
			{
				Int32 i = -1;
				ReportingPreferredRoleHistory obj = null;
				ReportingPreferredRoleHistoriesEnumerator enumerator = GetEnumerator();
				while(enumerator.MoveNext())
				{
					i++;
                    obj = enumerator.Current;
					if(i == index)
						return obj;
				}

				return null;
			}

		}

		ReportingPreferredRoleHistoriesEnumerator GetEnumerator()
		{
			return (new ReportingPreferredRoleHistoriesEnumerator(base.GetEnumerator()));
		}

		public ReportingPreferredRoleHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		/// <summary>
		/// Returns the first entry whose StampTime equals the argument exactly, or null.
		/// </summary>
		ReportingPreferredRoleHistory TimeStamp(DateTime TimeStamp)
		{

            ReportingPreferredRoleHistory obj = null;

            ReportingPreferredRoleHistoriesEnumerator enumerator =  GetEnumerator();
			
			while(enumerator.MoveNext())
			{

                obj = enumerator.Current;
            
                if (obj != null)
				{

                    if (obj.StampTime.Equals(TimeStamp))
					{
                        return obj;
					}
				}
			}

			return null;
		}


		public ReportingPreferredRoleHistory GetHistoryByVersion(Int32 Version)
		{

			ReportingPreferredRoleHistory obj = null;

			ReportingPreferredRoleHistoriesEnumerator enumerator =  GetEnumerator();

			while(enumerator.MoveNext())
			{

                obj = enumerator.Current;

                if (obj.StampVersion == Version)
				{
					return obj;
				}
			}

			return null;
		}

		protected internal ReportingPreferredRoleHistory CreateMember(System.Data.DataRow dr)
		{

			// Only the stamp is filled here; the four Guid values wait for the getters' load.
			ReportingPreferredRoleHistory member = m_Root.Factory.CreateReportingPreferredRoleHistory(m_Root, m_Parent);

            if (member != null)
			{
				member.RefreshStamp(dr);
			}

			return member;

		}


		public class ReportingPreferredRoleHistoriesEnumerator
		{

			///////
			// Atributos
			///////

			System.Collections.IEnumerator baseEnumerator;


			#region "Construtores"


			public ReportingPreferredRoleHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			#endregion

			public Boolean MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingPreferredRoleHistory Current
			{
				get
				{
					Object entry = baseEnumerator.Current;
                    return (ReportingPreferredRoleHistory)((DictionaryEntry)entry).Value;
				}
			}


			public void Reset()
			{

				baseEnumerator.Reset();

			}
		}




	}

}

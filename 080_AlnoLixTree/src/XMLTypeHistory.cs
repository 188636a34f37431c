/*
 * Holds a read-only history entry with XML type fields and a dictionary of
 * VisualFrameworkSubSystemHistory entries. XMLTypeHistory fills its fields from a data row and
 * loads them through GetMembers on the first read. Init fills the dictionary: it asks the root's
 * data layer for the parent object's history rows, builds one entry per row through the factory
 * and stores each under its StampVersion. Entries can then be found by position, by exact
 * StampTime or by version.
 */
using System;
using System.Collections.Generic;
using System.Collections;

namespace AlnoLix.Tree
{
	using Torvodex.Diagnostic.Logs;
	using AlnoLix.Tools;
	public class XMLTypeHistory : HistoryBase
	{
		
		#region Member Variables

		Guid m_ID;
		string m_Name;
		string m_Version;
		string m_Description;
		string m_XSD;
		string m_DefaultXML;
		#endregion

		#region Constructors

		internal XMLTypeHistory(DataObjectBase Parent) : base(Parent)
		{
			// Constructor
		}

		#endregion
		
		#region Member Functions

		/// <summary>
		/// Name, Version and XSD are cast directly and throw on DBNull; Description and DefaultXML
		/// become null instead.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = (string)dr["Name"];
			m_Version = (string)dr["Version"];
			
			if (!(dr["Description"] is System.DBNull))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			m_XSD = (string)dr["XSD"];
			
			if (!(dr["DefaultXML"] is System.DBNull))
			{
				m_DefaultXML = (string)dr["DefaultXML"];
			}
			else
			{
				m_DefaultXML = null;
			}
			
		}
		public Guid ID
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		public string Name
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Name;
			}
		}
		public string Version
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Version;
			}
		}
		public string Description
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Description;
			}
		}
		public string XSD
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_XSD;
			}
		}
		public string DefaultXML
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_DefaultXML;
			}
		}
		
		#endregion
	}
	
	#region Collection Class
	
	public class VisualFrameworkSubSystemHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// Points at the instance itself, so adds and lookups go through DictionaryBase's
		/// IDictionary implementation.
		/// </summary>
		private System.Collections.IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		
		#region Constructors
		
		internal VisualFrameworkSubSystemHistories()
		{
			m_diction = this;
		}
		
		#endregion
		
		#region Public Members
		
		public bool Contains(Int64 key)
		{
			return m_diction.Contains(key);
		}
		public void Clear()
		{
		}
		#endregion
		
		#region Collection
		
		/// <summary>
		/// Init is the only path that loads entries. A null Parent keeps any earlier parent, and
		/// loading happens only while the dictionary is empty, so a repeated call adds nothing
		/// twice.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		
		protected virtual bool InitializeCollection()
		{
			if (this.Count == 0)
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
				// The parent's Guid is passed as an upper-case string together with its object
				// type.
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				
				VisualFrameworkSubSystemHistory o;
				
				foreach (System.Data.DataRow dr in dt.Rows)
				{
					o = CreateMember(dr);
					if (o != null)
					{
						AddMemberToCollection(o);
					}
				}
			}
			catch(System.Exception ex)
			{
				throw ex;
			}
		}
		
		/// <summary>
		/// DictionaryBase rejects a key already present, so two rows with the same StampVersion
		/// make loading throw.
		/// </summary>
		internal void AddMemberToCollection(VisualFrameworkSubSystemHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		#endregion
		
		#region Indexers
		
		/// <summary>
		/// Position follows the underlying hashtable's enumeration order, which is not sorted by
		/// version; an index out of range gives null.
		/// </summary>
		public VisualFrameworkSubSystemHistory this[int index]
		{
			get
			{
				int i = -1;
				VisualFrameworkSubSystemHistory result = null;
				VisualFrameworkSubSystemHistoriesEnumerator e = GetEnumerator();
				while (e.MoveNext())
				{
					i++;
					result = e.Current;
					if (i == index)
					{
						return result;
					}
				}
				return null;
			}
		}
		
		/// <summary>
		/// Because this enumerator is private, it serves only the lookups in this class; code
		/// outside that enumerates the collection gets the inherited enumerator with
		/// DictionaryEntry items.
		/// </summary>
		private new VisualFrameworkSubSystemHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkSubSystemHistoriesEnumerator(base.GetEnumerator());
		}
		
		public VisualFrameworkSubSystemHistory this[System.DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		/// <summary>
		/// Linear scan returning the first entry whose StampTime equals the given time exactly.
		/// </summary>
		private VisualFrameworkSubSystemHistory TimeStamp(System.DateTime TimeStamp)
		{
			VisualFrameworkSubSystemHistory o = null;
			VisualFrameworkSubSystemHistoriesEnumerator e = GetEnumerator();
			
			while (e.MoveNext())
			{
				o = e.Current;
				
				if (o != null)
				{
					if (o.StampTime.Equals(TimeStamp))
					{
						return o;
					}
				}
			}
			return null;
		}
		/// <summary>
		/// Linear scan for the first entry with the given StampVersion; returns null when none
		/// matches.
		/// </summary>
		public VisualFrameworkSubSystemHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkSubSystemHistory o = null;
			VisualFrameworkSubSystemHistoriesEnumerator e = GetEnumerator();
			while (e.MoveNext())
			{
				o = e.Current;
				if (o.StampVersion == Version)
				{
					return o;
				}
			}
			return null;
		}
		#endregion
		
		#region Members
		
		/// <summary>
		/// The factory object gets its stamp values from the row through RefreshStamp. A null
		/// factory result is returned as is and skipped by GetMembers.
		/// </summary>
		protected internal VisualFrameworkSubSystemHistory CreateMember(System.Data.DataRow dr)
		{
			VisualFrameworkSubSystemHistory VisualFrameworkSubSystemHistoryObj = m_Root.Factory.CreateVisualFrameworkSubSystemHistory(m_Root, m_Parent);
			
			if (VisualFrameworkSubSystemHistoryObj != null)
			{
				VisualFrameworkSubSystemHistoryObj.RefreshStamp(dr);
			}
			return VisualFrameworkSubSystemHistoryObj;
		}
		#endregion
		
		#region Class VisualFrameworkSubSystemHistoriesEnumerator
		
		public class VisualFrameworkSubSystemHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public VisualFrameworkSubSystemHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public VisualFrameworkSubSystemHistory Current
			{
				get
				{
					Object enumObj = baseEnumerator.Current;
					return (VisualFrameworkSubSystemHistory)(((System.Collections.DictionaryEntry)enumObj).Value);
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}
	#endregion
}

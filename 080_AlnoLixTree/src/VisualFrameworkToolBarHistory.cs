/*
 * Holds one historical snapshot of a toolbar record. RefreshMember copies a data row into private
 * fields, reading its columns by the VisualFrameworkToolBar column names. Each public getter calls
 * GetMembers first while Loaded is false, so the snapshot's values are fetched only when one is
 * first read. The class exposes no setters, so a snapshot cannot be changed through it.
 */
using System;
using System.Data;

using Torvodex.Common.Tools;

using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Language;

namespace AlnoLix.Tree
{
	// ****************************************************************************
	//	Class VisualFrameworkToolBarHistory
	// ****************************************************************************
	public class VisualFrameworkToolBarHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDVisualFramework;
		private String m_Name;
		/// <summary>
		/// Created with DoubleValue.DefaultValue; RefreshMember replaces it with the stored number,
		/// or calls SetNull when the column holds DBNull.
		/// </summary>
		private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);
		private Guid m_IDProjectSharedString;
		private Guid m_IDSharedMediaIcon;
		
		//*************************************************************************
		/// <summary>
		/// Constructor
		/// </summary>
		internal VisualFrameworkToolBarHistory (DataObjectBase Parent) : base(Parent) { }
		
		//*************************************************************************
		/// <summary>
		/// Refresh the property members of the object with the values stored in the database
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[VisualFrameworkToolBar.MEMBER_ID]);
			m_IDVisualFramework = DWConvertion.ToGuid(dr[VisualFrameworkToolBar.MEMBER_IDVISUALFRAMEWORK]);
			// This column has no DBNull branch, so it must hold a string, because casting DBNull
			// to String throws InvalidCastException.
			m_Name = (String)dr[VisualFrameworkToolBar.MEMBER_NAME];
			if (!(dr[VisualFrameworkToolBar.MEMBER_CHILDORDER] is System.DBNull))
				m_ChildOrder.Value = Convert.ToDouble(dr[VisualFrameworkToolBar.MEMBER_CHILDORDER]);
			else
				m_ChildOrder.SetNull();
			// An empty foreign key is stored as Guid.Empty, so callers test against Guid.Empty
			// rather than null.
			if (!(dr[VisualFrameworkToolBar.MEMBER_IDPROJECTSHAREDSTRING] is System.DBNull))
				m_IDProjectSharedString = DWConvertion.ToGuid(dr[VisualFrameworkToolBar.MEMBER_IDPROJECTSHAREDSTRING]);
			else
				m_IDProjectSharedString = Guid.Empty;
			if (!(dr[VisualFrameworkToolBar.MEMBER_IDSHAREDMEDIAICON] is System.DBNull))
				m_IDSharedMediaIcon = DWConvertion.ToGuid(dr[VisualFrameworkToolBar.MEMBER_IDSHAREDMEDIAICON]);
			else
				m_IDSharedMediaIcon = Guid.Empty;
		}
		
		/// <summary>
		/// Member ID
		/// </summary>
		public Guid ID 
		{ 
			// Every getter below follows this pattern: fetch the members if they are not yet
			// Loaded, then return the field.
			get 
			{
				if (!Loaded) GetMembers ();
				return m_ID; 
			} 
		}

		/// <summary>
		/// Foreign key VisualFramework
		/// </summary>
		public Guid IDVisualFramework 
		{ 
			get 
			{
				if (!Loaded) GetMembers ();
				return m_IDVisualFramework; 
			} 
		}

		/// <summary>
		/// Member Name
		/// </summary>
		public String Name 
		{ 
			get 
			{
				if (!Loaded) GetMembers ();
				return m_Name; 
			} 
		}

		/// <summary>
		/// Member ChildOrder
		/// </summary>
		public DoubleValue ChildOrder 
		{ 
			get 
			{
				if (!Loaded) GetMembers ();
				return m_ChildOrder;	
			} 
		}

		/// <summary>
		/// Foreign key ProjectSharedString
		/// </summary>
		public Guid IDProjectSharedString 
		{ 
			get 
			{
				if (!Loaded) GetMembers ();
				// Guid.Empty here means the snapshot recorded no shared string.
				return m_IDProjectSharedString; 
			} 
		}

		/// <summary>
		/// Foreign key SharedMediaIcon
		/// </summary>
		public Guid IDSharedMediaIcon 
		{ 
			get 
			{
				if (!Loaded) GetMembers ();
				// Guid.Empty here means the snapshot recorded no icon.
				return m_IDSharedMediaIcon; 
			} 
		}
	} 
}

/*
 * Holds one read-only historical row of a reporting POV area background, built on HistoryBase.
 * RefreshMember copies the id, reporting id, name, description and the binary Stream column into
 * fields. Each property calls GetMembers while Loaded is false, then returns its field.
 */
namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.IO;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.ServerLibrary;
	using AlnoLix.Tools;
	using AlnoLix.Tools.Log;

	/// <summary>
	/// </summary>
	public class ReportingPOVAreaBackgroundHistory :
		AlnoLix.Tree.HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDReporting;
		private string m_Name;
		private string m_Description;
		private byte[] m_Stream;


		internal ReportingPOVAreaBackgroundHistory(DataObjectBase Parent) : base(Parent)
		{
		} //  ReportingPOVAreaBackground


		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid((dr["ID"]));
			m_IDReporting = DWConvertion.ToGuid((dr["IDReporting"]));
			m_Name = (string)dr["Name"];
			if ((!(dr["Description"] is DBNull)))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			} // if			
			// Stream is cast to a byte array with no DBNull check, so the column must hold data;
			// the Stream property returns this same array reference.
			m_Stream = (byte[])dr["Stream"];
		}  //  RefreshMember

		/// <summary></summary>
		public Guid ID
		{
			get
			{
				// The first read loads all fields, and later reads use them as loaded.
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_ID;
			} // get
		} //  ID


		/// <summary></summary>
		public Guid IDReporting
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_IDReporting;
			} // get
		} //  IDReporting


		/// <summary></summary>
		public string Name
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_Name;
			} // get
		} //  Name


		/// <summary></summary>
		public string Description
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_Description;
			} // get
		} //  Description


		/// <summary></summary>
		public byte[] Stream
		{
			get
			{
				if ((!Loaded))
				{
					GetMembers();
				} // if
				return m_Stream;
			} // get
		} //  Stream

	} // ReportingPOVAreaBackgroundHistory
} // AlnoLix.Tree

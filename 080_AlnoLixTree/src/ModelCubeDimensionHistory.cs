/*
 * Holds one historical snapshot of a cube-to-dimension link: the IDs of the link, the cube and the
 * dimension, its ordinal and two flags. RefreshMember copies these from a data row. Each public
 * getter first calls the base class's GetMembers while Loaded is false, so the values are fetched
 * lazily on first read.
 */
namespace AlnoLix.Tree
{ 
	using System;
	using System.Data;

	
	using Torvodex.Common.Tools;
	using AlnoLix.ServerLibrary;
	using AlnoLix.Tools;
	
	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.ObjectRepresentation;
	using AlnoLix.ServerAPI.XMLQueries;
	using AlnoLix.ServerAPI.Database;
	
	public class ModelCubeDimensionHistory : HistoryBase{

		private Guid m_ID;
		private Guid m_IDModelCube;
		private Guid m_IDModelDimension;
		private int m_Ordinal;
		private bool m_IsMeasure;
		private bool m_OmitForCellNotes;
		
		internal ModelCubeDimensionHistory(DataObjectBase Parent) :base(Parent) {
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModelCube = DWConvertion.ToGuid(dr["IDModelCube"]);
			m_IDModelDimension = DWConvertion.ToGuid(dr["IDModelDimension"]);
			// Convert.ToInt32 throws InvalidCastException if the Ordinal column holds DBNull.
			m_Ordinal = Convert.ToInt32(dr["Ordinal"]);
			m_IsMeasure = DWConvertion.ToBoolean(dr["IsMeasure"]);
			m_OmitForCellNotes = DWConvertion.ToBoolean(dr["OmitForCellNotes"]);
		}

		public Guid ID
		{
			get
			{
				// Later reads skip the load once the base class reports Loaded.
				if (!Loaded) {
					GetMembers();
				}
				return m_ID;
			}
		}
		
		public Guid IDModelCube
		{
			get
			{
				if (!Loaded) {
					GetMembers();
				}
				return m_IDModelCube;
			}
		}
		
		public Guid IDModelDimension
		{
			get
			{
				if (!Loaded) {
					GetMembers();
				}
				return m_IDModelDimension;
			}
		}
		
		public int Ordinal
		{
			get
			{
				if (!Loaded) {
					GetMembers();
				}
				return m_Ordinal;
			}
		}
		
		public bool IsMeasure
		{
			get
			{
				if (!Loaded) {
					GetMembers();
				}
				return m_IsMeasure;
			}
		}
		
		public bool OmitForCellNotes
		{
			get
			{
				if (!Loaded) {
					GetMembers();
				}
				return m_OmitForCellNotes;
			}
		}
	}
}

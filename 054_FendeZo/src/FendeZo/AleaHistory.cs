/*
 * Holds one historic Alea row as read-only, COM-visible properties. RefreshMember copies the ID,
 * project ID, name, description and version stamp out of a DataRow and turns DBNull in the
 * optional columns into null or a null IntValue. Each getter calls GetMembers first whenever
 * Loaded is false, then returns the cached field. Any exception raised on the way is rethrown
 * wrapped in a COMTreeException, so COM callers see one exception type.
 */
using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.Tools;

namespace FendeZo
{
    /// <summary>
    ///AleaHistory containing an old version of Alea 
    /// </summary> 
    [Guid("acc2107d-15ab-4ef9-ba14-c7176f9b467b"), ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true), Description("AleaHistory containing an old version of Alea ")]
    public class AleaHistory : HistoryBase
    {
		private Guid		 m_ID = new Guid();
		private Guid		 m_IDProject = new Guid();
		private string		 m_Name = null;
		private string		 m_Description = null;
		/// <summary>
		/// Held as an IntValue so that a DBNull column can be recorded through SetNull;
		/// RefreshMember writes into this same object rather than assigning a new one.
		/// </summary>
		private IntValue m_VersionStamp = new IntValue(IntValue.DefaultValue, false);
   
		internal AleaHistory(Root root, DataObjectBase Parent) : base(root, Parent) {}

		internal override void RefreshMember(DataRow dr)
		{
				m_ID = DWConvertion.ToGuid(dr["ID"]);
				m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
				// Name is cast without a DBNull check, so the row must carry a non-null Name; a
				// DBNull there raises InvalidCastException out of RefreshMember, which has no try
				// block.
				m_Name = (string)dr["Name"];
				// A DBNull Description becomes null, which clears any value left from an earlier
				// refresh.
				if(!(dr["Description"] is DBNull))
				{
					m_Description = (string)dr["Description"];
				}
				else { m_Description = null; }

				if(!(dr["VersionStamp"] is DBNull))
				{
					// Convert.ToInt32 accepts any numeric column type, so a stored long 7 or
					// decimal 7 both give 7; a value outside the Int32 range throws
					// OverflowException.
					m_VersionStamp.Value = Convert.ToInt32(dr["VersionStamp"]);
				}
				else
				{
					m_VersionStamp.SetNull();
				}
		}
		///<summary><c>ID</c> <c>ID</c> <c>[read] [RO]</c></summary>
		public string ID
		{
			[DispId(110)]
			[Description("Identification")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_ID.ToString();
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}
		///<summary><c>IDProject</c> <c>IDProject</c> <c>[read] [RO]</c></summary>
		public string IDProject
		{
			[DispId(120)]
			[Description("Referenced ID of the project")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_IDProject.ToString();
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}
		///<summary><c>Name</c> <c>Name</c> <c>[read] [RO]</c></summary>
		public string Name
		{
			[DispId(130)]
			[Description("Unique Name of the object within application")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_Name;
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}
		///<summary><c>Description</c> <c>Description</c> <c>[read] [RO]</c></summary>
		public string Description
		{
			[DispId(100)]
			[Description("Description of the alea database")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_Description;
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}
		///<summary><c>VersionStamp</c> <c>VersionStamp</c> <c>[read] [RO]</c></summary>
		public IntValue VersionStamp
		{
			[DispId(140)]
			[Description("Version identifier of the entry. Managed by the subsystem alea.")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_VersionStamp;
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}

    }

}

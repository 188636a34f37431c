/*
 * Holds one historic row of an XML type definition as read-only, COM-visible properties.
 * RefreshMember copies the ID, name, version, description, XSD and default XML out of a DataRow.
 * Each getter calls GetMembers first whenever Loaded is false and then returns the cached field.
 * Any exception is rethrown wrapped in a COMTreeException.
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
    ///XMLTypeHistory containing an old version of XMLType 
    /// </summary> 
    [Guid("efc57871-5e59-4b93-b607-f1227223c207"), ClassInterface(ClassInterfaceType.AutoDual)]
    [ComVisible(true), Description("XMLTypeHistory containing an old version of XMLType ")]
    public class XMLTypeHistory : HistoryBase
    {
		private Guid		 m_ID = new Guid();
		private string		 m_Name = null;
		private string		 m_Version = null;
		private string		 m_Description = null;
		private string		 m_XSD = null;
        private string m_DefaultXML = null;
   
		/// <summary>
		/// Root and parent go straight to HistoryBase; the fields keep their initial values until
		/// RefreshMember runs.
		/// </summary>
		internal XMLTypeHistory(Root root, DataObjectBase Parent) : base(root, Parent) {}

		internal override void RefreshMember(DataRow dr)
		{
				m_ID = DWConvertion.ToGuid(dr["ID"]);
				// Name and Version are cast without a DBNull check, so the row must hold non-null
				// values for both; a DBNull raises InvalidCastException from RefreshMember.
				m_Name = (string)dr["Name"];
				m_Version = (string)dr["Version"];
				// A DBNull Description becomes null, which clears any value left from an earlier
				// refresh.
				if(!(dr["Description"] is DBNull))
				{
					m_Description = (string)dr["Description"];
				}
				else { m_Description = null; }

				// XSD is required in the same way, while DefaultXML below is optional and is set
				// to null when its column is DBNull.
				m_XSD = (string)dr["XSD"];
				if(!(dr["DefaultXML"] is DBNull))
				{
					m_DefaultXML = (string)dr["DefaultXML"];
				}
				else { m_DefaultXML = null; }
		}
		///<summary><c>ID</c> <c>ID</c> <c>[read] [RO]</c></summary>
		public string ID
		{
			[DispId(100)]
			[Description("ID of the XML definition")]
			get{
				try{
					// Every getter repeats this Loaded check, so whichever property is read first
					// triggers GetMembers.
					if(!Loaded) {GetMembers();}
					return m_ID.ToString();
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}
		///<summary><c>Name</c> <c>Name</c> <c>[read] [RO]</c></summary>
		public string Name
		{
			[DispId(110)]
			[Description("name of the XML type, unique together with version")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_Name;
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}
		///<summary><c>Version</c> <c>Version</c> <c>[read] [RO]</c></summary>
		public string Version
		{
			[DispId(120)]
			[Description("version information ")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_Version;
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}
		///<summary><c>Description</c> <c>Description</c> <c>[read] [RO]</c></summary>
		public string Description
		{
			[DispId(130)]
			[Description("Description of the XML type")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_Description;
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}
		///<summary><c>XSD</c> <c>XSD</c> <c>[read] [RO]</c></summary>
		public string XSD
		{
			[DispId(140)]
			[Description("The XSD definition to check the XML structure")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_XSD;
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}
		///<summary><c>DefaultXML</c> <c>DefaultXML</c> <c>[read] [RO]</c></summary>
		public string DefaultXML
		{
			[DispId(150)]
			[Description("Default Xml value")]
			get{
				try{
					if(!Loaded) {GetMembers();}
					return m_DefaultXML;
				}
				catch(Exception RetVal_){throw new COMTreeException(RetVal_);}
			}
		}

    }

}

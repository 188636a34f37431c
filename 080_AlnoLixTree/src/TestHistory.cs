/*
 * Holds one historical snapshot of a test record as read-only values filled from a data row, for
 * use through the HistoryBase machinery. RefreshMember copies each column into a private field.
 * Depending on the field type, database nulls become null, Guid.Empty or a value wrapper marked
 * null. Every public getter calls GetMembers when Loaded is false before returning its field, so
 * values are filled on first read. The Properties getter builds a PropertiesHistory for the parent
 * object at this snapshot's StampVersion.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.ServerAPI;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Resource;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for TestHistory.
	/// </summary>
	public class TestHistory: HistoryBase
	{
		#region ctor and Init

		internal TestHistory(DataObjectBase Parent):base(Parent)
		{
		}


		#endregion

		#region Properties



		#region Sub Properties

		#region PropertiesHistory

		/// <summary>
		/// A new PropertiesHistory is built on every read rather than cached, so two reads give two
		/// separate objects. Each is created on the root, then scoped by Init to the parent object
		/// and this snapshot's StampVersion.
		/// </summary>
		public PropertiesHistory Properties
		{
			get
			{
				PropertiesHistory fHistories;
				fHistories = new PropertiesHistory(this.Root());
				fHistories.Init(Parent(), StampVersion);
				return fHistories;
	
			}
		}

		#endregion

		#endregion

		#region History support functions
		/// <summary>
		/// Name, Int1, Float1, Text1, Binary1, Date1 and String1 are cast or passed to Convert with
		/// no DBNull check, so the row must hold values for them or the cast or conversion throws.
		/// The columns ending in 2, and Description, are checked for DBNull first.
		/// </summary>
		internal override  void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = (string)(dr["Name"]);
			if(!(dr["Description"] is DBNull)) 
			{
				m_Description= (string)(dr["Description"]);
			}
			else
			{
				m_Description= null;
			}
			m_Int1 = Convert.ToInt32(dr["Int1"]);
			 {
				// Int2 is held in a value wrapper rather than a nullable int. A present value is
				// written into the existing wrapper through Value, and DBNull marks it with
				// SetNull instead of replacing the field.
				if(!(dr["Int2"] is DBNull)) 
				{
					m_Int2.Value = Convert.ToInt32(dr["Int2"]);
				}
				else
				{
					m_Int2.SetNull();
				}
			}
			m_Float1 = Convert.ToDouble(dr["Float1"]);
			 {
				if(!(dr["Float2"] is DBNull)) 
				{
					m_Float2.Value = Convert.ToDouble(dr["Float2"]);
				}
				else
				{
					m_Float2.SetNull();
				}
			}
			m_Bit1 = DWConvertion.ToBoolean(dr["Bit1"]);
			 {
				if(!(dr["Bit2"] is DBNull)) 
				{
					m_Bit2.Value = DWConvertion.ToBoolean(dr["Bit2"]);
				}
				else
				{
					m_Bit2.SetNull();
				}
			}
			m_Text1 = (string)(dr["Text1"]);
			// Reference-typed optional columns such as Text2, Binary2, String2 and Description
			// become plain null on DBNull, unlike the wrapped numeric, bool and date columns.
			if(!(dr["Text2"] is DBNull)) 
			{
				m_Text2= (string)(dr["Text2"]);
			}
			else
			{
				m_Text2= null;
			}
			m_Binary1 = (byte[])(dr["Binary1"]);
			if(!(dr["Binary2"] is DBNull)) 
			{
				m_Binary2= (byte[])(dr["Binary2"]);
			}
			else
			{
				m_Binary2= null;
			}
			m_Date1 = (DateTime)(dr["Date1"]);
			 {
				if(!(dr["Date2"] is DBNull)) 
				{
					m_Date2.Value = (DateTime)(dr["Date2"]);
				}
				else
				{
					m_Date2.SetNull();
				}
			}
			m_Guid1 = DWConvertion.ToGuid(dr["Guid1"]);
			// Guid is a value type with no null, so a DBNull Guid2 is stored as Guid.Empty.
			// Readers cannot tell a null column from a stored empty Guid.
			if(!(dr["Guid2"] is DBNull)) 
			{
				m_Guid2 = DWConvertion.ToGuid(dr["Guid2"]);
			}
			else
			{
				m_Guid2= Guid.Empty;
			}
			m_String1 = (string)(dr["String1"]);
			if(!(dr["String2"] is DBNull)) 
			{
				m_String2= (string)(dr["String2"]); 
			}
			else
			{
				m_String2= null;
			}
		}

		#region Members
		
		private Guid m_ID;
		
		private string m_Name;
		
		private string m_Description;
		
		private int m_Int1;
		
		/// <summary>
		/// Each wrapper field starts from its type's DefaultValue with false as the second
		/// argument; RefreshMember later sets it or calls SetNull on it in place.
		/// </summary>
		private IntValue  m_Int2 = new IntValue(IntValue.DefaultValue, false);
		
		private double m_Float1;
		
		private DoubleValue  m_Float2 = new DoubleValue(DoubleValue.DefaultValue, false);
		
		private bool m_Bit1;
		
		private BoolValue  m_Bit2 = new BoolValue(BoolValue.DefaultValue, false);
		
		private string m_Text1;
		
		private string m_Text2;
		
		private byte[] m_Binary1;
		
		private byte[] m_Binary2;
		
		private DateTime m_Date1;
		
		private DateTimeValue  m_Date2 = new DateTimeValue(DateTimeValue.DefaultValue, false);
		
		private Guid m_Guid1;
		
		private Guid m_Guid2;
		
		private string m_String1;
		
		private string m_String2;
		


		#endregion

		#region Properties




		/// <summary>
		/// All getters below follow one pattern: while Loaded is false, GetMembers runs first, then
		/// the field is returned.
		/// </summary>
		public  System.Guid ID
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

		/// <summary>
		/// Test property
		/// </summary>
		public  string Name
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

		/// <summary>
		/// test property	
		/// </summary>
		public  string Description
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

		public  int Int1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Int1;
			}
		}

		public  IntValue Int2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Int2;
			}
		}

		public  double Float1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Float1;
			}
		}

		public  DoubleValue Float2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Float2;
			}
		}

		public  bool Bit1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Bit1;
			}
		}

		public  BoolValue Bit2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Bit2;
			}
		}

		public  string Text1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Text1;
			}
		}

		public  string Text2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Text2;
			}
		}

		/// <summary>
		/// The getter hands out the same array the field holds, so a caller that changes its bytes
		/// changes what this snapshot returns afterwards.
		/// </summary>
		public  byte[] Binary1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Binary1;
			}
		}

		public  byte[] Binary2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Binary2;
			}
		}

		public  System.DateTime Date1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Date1;
			}
		}

		public  DateTimeValue Date2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Date2;
			}
		}

		public  System.Guid Guid1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Guid1;
			}
		}

		public  System.Guid Guid2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_Guid2;
			}
		}

		public  string String1
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_String1;
			}
		}

		public  string String2
		{
			get
			{
				if (!Loaded)
				{
					GetMembers(); 
				}
				return m_String2;
			}
		}
		

		#endregion

		#endregion

		#endregion
	}
}

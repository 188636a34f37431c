/*
 * Holds one row of the node table in memory: FromDataReader or PopulateFrom fills the fields from
 * a reader, the properties edit them, and GenerateInsertSQL or GenerateUpdateSQL turn them back
 * into SQL fragments for the chosen database. Both generators stamp the modifying user and time
 * and recompute the checksum before writing, so CheckCRC on a later read compares the stored CRC
 * with one rebuilt from the same fields. A user-chosen display order travels inside the Title
 * column as a fixed-width prefix, split off on read and rebuilt on write. The password column
 * holds output of ReportDeskCommon.EncryptPWD, which PasswordMatch and SetPassword both produce.
 */
using System;
using System.Data;
using System.Text;

namespace Agora.ReportDesk.Common
{
	public sealed class ReportDeskNode
	{
		#region DBCOl_ Constants
		public const string DBCOl_Category = "Category";
		public const string DBCOl_NodeID = "NodeID";
		public const string DBCOl_ParentID = "ParentID";
		public const string DBCOl_NodeType = "NodeType";
		public const string DBCOl_NodeSubType = "NodeSubType";
		public const string DBCOl_Code = "Code";
		public const string DBCOl_Title = "Title";
		public const string DBCOl_Comments = "Comments";
		public const string DBCOl_Link1ID = "Link1ID";
		public const string DBCOl_Link2ID = "Link2ID";
		public const string DBCOl_Other = "Other";
		public const string DBCOl_ModifiedBy = "ModifiedBy";
		public const string DBCOl_ModifiedDate = "Modified";
		public const string DBCOl_Locked = "Locked";
		public const string DBCOl_Password = "Password";
		public const string DBCOl_Other2 = "Other2";
		public const string DBCOl_CRC = "CRC";

		public const int CategoryMax=200000;
		public const int CategoryMin=100000;
		#endregion

		/// <summary>
		/// -1 marks a node not yet stored; the NodeID setter accepts a value only while it is still
		/// -1.
		/// </summary>
		private int  _nodeID = -1;
		private int  _category;
		private int _parentID;
		private short  _nodeType;
		private short  _nodeSubType;
		private string  _code="";
		private string  _title="";
		private string  _comments="";
		private int  _link1ID;
		private int  _link2ID;
		private int  _other;
		private string  _modifiedBy="";
		/// <summary>
		/// Zero ticks, the same as DateTime.MinValue, until PopulateFrom or a generator sets it.
		/// </summary>
		private DateTime  _modifiedDate= new DateTime(0);
		private short  _locked;
		private string  _password="";
		private int  _other2;
		private int  _CRC;
		private bool _isExternalReferenceNode;
		/// <summary>
		/// 0 means no user-defined order, and CreateTitle then writes the title with no prefix.
		/// </summary>
		int _displayOrder=0;

		/// <summary>
		/// Stored title layout is seven digits, this marker, then the real title, so display order
		/// 42 with title Sales is stored as 0000042|:|Sales.
		/// </summary>
		private const string DisplayOrderPlaceHolder="|:|";
		private const string DisplayOrderFormat="0000000";

		#region Constructor/Destructor
		/// <summary>
		/// Leaves NodeID at -1 and every text field empty until the properties fill them.
		/// </summary>
		public ReportDeskNode(int category, int parentID, short nodeType, short nodeSubType)
		{
			_category = category;
			_nodeType = nodeType;
			_parentID = parentID;
			_nodeSubType = nodeSubType;
		}
		/// <summary>
		/// The external-reference flag has no setter, so only this constructor can set it.
		/// </summary>
		public ReportDeskNode(int category, int parentID, short nodeType, short nodeSubType, bool isExternalReferenceNode)
		{
			_category = category;
			_nodeType = nodeType;
			_parentID = parentID;
			_nodeSubType = nodeSubType;
			_isExternalReferenceNode=isExternalReferenceNode;
		}
		/// <summary>
		/// Used only by FromDataReader, which fills every field from the row straight after.
		/// </summary>
		private ReportDeskNode()
		{
		}
		#endregion

		#region Static Methods
		public static ReportDeskNode FromDataReader(IDataReader reader)
		{
			ReportDeskNode  node = new ReportDeskNode ();
			node.PopulateFrom(reader);
			return node;
		}
		#endregion

		#region Standard Methods
		/// <summary>
		/// Numeric columns go through ToString and Parse, so any numeric provider type works, while
		/// text columns are cast straight to string, so a DBNull in Code, Title, Comments,
		/// ModifiedBy or Password throws InvalidCastException; Modified must already be a DateTime.
		/// </summary>
		public void PopulateFrom(IDataReader reader)
		{
			_category = int.Parse(reader[DBCOl_Category].ToString());
			_nodeID = int.Parse(reader[DBCOl_NodeID].ToString());
			_parentID = int.Parse(reader[DBCOl_ParentID].ToString());
			_nodeType = short.Parse(reader[DBCOl_NodeType].ToString());
			_nodeSubType = short.Parse(reader[DBCOl_NodeSubType].ToString());
			_code =((string)reader[DBCOl_Code]).Trim(); 
			_title = ((string)reader[DBCOl_Title]).Trim();

			//check for user-defined display order
			if(_title.IndexOf(DisplayOrderPlaceHolder)!=-1)
			{
				// The marker may appear anywhere, but the order is always read from the first
				// seven characters and the title from character ten on: 0000042|:|Sales gives 42
				// and Sales.
				_displayOrder=int.Parse(
					_title.Substring(
					0
					,DisplayOrderFormat.Length));
				_title=
					_title.Substring(
					DisplayOrderFormat.Length+
					DisplayOrderPlaceHolder.Length);
			}
			
			_comments = ((string)reader[DBCOl_Comments]).Trim();
			_link1ID = int.Parse(reader[DBCOl_Link1ID].ToString());
			_link2ID = int.Parse(reader[DBCOl_Link2ID].ToString());
			_other = int.Parse(reader[DBCOl_Other].ToString());
			_modifiedBy = ((string)reader[DBCOl_ModifiedBy]).Trim();
			_modifiedDate = (DateTime) reader[DBCOl_ModifiedDate];
			_locked = short.Parse(reader[DBCOl_Locked].ToString());
			_password = ((string)reader[DBCOl_Password]).Trim();
			_other2 = int.Parse(reader[DBCOl_Other2].ToString());
			_CRC = int.Parse(reader[DBCOl_CRC].ToString());
		}
		/// <summary>
		/// Returns only the column list and VALUES clause, starting with a space and parenthesis,
		/// so the caller supplies INSERT INTO and the table. User and time are stamped before
		/// BuildCRC because the checksum reads both, and the stamp stays on the object afterwards.
		/// </summary>
		public string GenerateInsertSQL (ReportDeskDBHints hint, string userName)
		{
			_modifiedDate=DateTime.Now;
			_modifiedBy =userName;
			_CRC = BuildCRC ();
			StringBuilder str = new StringBuilder ();
			str.Append (" (");
			str.Append ("Category,");
			// NodeID appears only for Oracle; this check and the one in the VALUES list must stay
			// in step or column and value counts differ.
			if (hint==ReportDeskDBHints .Oracle )
			{
				str.Append ("NodeID,");
			}
			str.Append ("ParentID,");
			str.Append ("NodeType,");
			str.Append ("NodeSubType,");
			str.Append ("Code,");
			str.Append ("Title,");
			str.Append ("Comments,");
			str.Append ("Link1ID,");
			str.Append ("Link2ID,");
			str.Append ("Other,");
			str.Append ("ModifiedBy,");
			str.Append ("Modified,");
			str.Append ("Locked,");
			str.Append ("Password,");
			str.Append ("Other2,");
			str.Append (DBCOl_CRC);
			str.Append (") ");
			str.Append ("VALUES (" +_category);
			if (hint==ReportDeskDBHints .Oracle )
			{
				str.Append ("," + _nodeID);
			}
			str.Append ("," + _parentID);
			str.Append ("," + _nodeType);
			str.Append ("," + _nodeSubType);
			str.Append (",N'" + ReportDeskCommon .MakeDatabaseSafe (hint ,_code) + "'");
			// The display-order prefix is joined after escaping, and holds only digits and the
			// marker.
			str.Append (",N'" + CreateTitle(ReportDeskCommon .MakeDatabaseSafe (hint ,_title), _displayOrder) + "'");
			str.Append (",N'" + ReportDeskCommon .MakeDatabaseSafe (hint ,_comments) + "'");
			str.Append ("," + _link1ID);
			str.Append ("," + _link2ID);
			str.Append ("," + _other);
			str.Append (",N'" + ReportDeskCommon .MakeDatabaseSafe (hint ,_modifiedBy) +"'");
			// Date literal per database: Oracle wraps it in TO_DATE with an explicit format mask,
			// MySQL uses double quotes, and SQL Server, Access, DB2 and Unknown use single quotes.
			switch (hint)
			{
				case ReportDeskDBHints .Oracle :
					str.Append (",TO_DATE('" + ReportDeskCommon .MakeDatabaseSafe (hint ,_modifiedDate) + "','YYYY-MM-DD HH:MI:SS')");
					break;
				case ReportDeskDBHints .MYSQL :
					str.Append (",\"" + ReportDeskCommon .MakeDatabaseSafe (hint ,_modifiedDate) + "\"");
					break;
				default :
					str.Append (",'" + ReportDeskCommon .MakeDatabaseSafe (hint ,_modifiedDate) + "'");
					break;
			}
			str.Append ("," + _locked);
			// Password is written without the N prefix used for the other text columns.
			str.Append (",'" + ReportDeskCommon .MakeDatabaseSafe (hint ,_password) + "'");
			str.Append ("," + _other2);
			str.Append ("," + _CRC);
			str.Append (")");
			return str.ToString ();
		}
		/// <summary>
		/// Returns only the SET clause; the caller adds UPDATE, the table and a WHERE, since NodeID
		/// is not written. As with inserts, the stamp is set before BuildCRC, and only Oracle gets
		/// TO_DATE, so MySQL takes the single-quoted form here.
		/// </summary>
		public string GenerateUpdateSQL(ReportDeskDBHints hint, string userName)
		{
			
	        _modifiedDate = DateTime.Now;
			_modifiedBy = userName;
			_CRC = BuildCRC();
			StringBuilder str = new StringBuilder();
			str.Append("SET Category = " + _category);
			
			str.Append(",Code = N'" + ReportDeskCommon.MakeDatabaseSafe(hint, _code) + "'");
			str.Append(",Comments = N'" + ReportDeskCommon.MakeDatabaseSafe(hint, _comments) + "'");
			str.Append(",CRC = " + _CRC);
			str.Append(",Link1ID = " + _link1ID);
			str.Append(",Link2ID = " + _link2ID);
			str.Append(",Locked = " + _locked);
			str.Append(",ModifiedBy = '" + ReportDeskCommon.MakeDatabaseSafe(hint, _modifiedBy) + "'");
			if (hint == ReportDeskDBHints.Oracle)
			{
				str.Append(",Modified = TO_DATE('" + ReportDeskCommon.MakeDatabaseSafe(hint, _modifiedDate) + "','YYYY-MM-DD HH:MI:SS')");
			}
			else
			{
				str.Append(",Modified = '" + ReportDeskCommon.MakeDatabaseSafe(hint, _modifiedDate) + "'");
			}
			str.Append(",NodeSubType = " + _nodeSubType);
			str.Append(",NodeType = " + _nodeType);
			str.Append(",Other = " + _other);
			str.Append(",Other2 = " + _other2);
			str.Append(",ParentID = " + _parentID);
			str.Append(",Password = '" + ReportDeskCommon.MakeDatabaseSafe(hint, _password) + "'");
			str.Append(",Title = N'" + CreateTitle(ReportDeskCommon.MakeDatabaseSafe(hint, _title), _displayOrder) + "'");

			return str.ToString();
		}
		/// <summary>
		/// Inverse of the split in PopulateFrom: order 42 gives 0000042|:| followed by the title,
		/// while zero or a negative order returns the title alone.
		/// </summary>
		private static string CreateTitle(string title, int displayOrder)
		{
			if(displayOrder<=0)
			{
				return title;
			}
			else
			{
				return displayOrder.ToString(DisplayOrderFormat)+DisplayOrderPlaceHolder+title;
			}
		}
		/// <summary>
		/// Mixes every stored column except NodeID and CRC itself into one int, using the title
		/// without its display-order prefix. Text fields add only the result of a comparison
		/// against a fixed string. unchecked lets sums and products wrap instead of throwing, and
		/// integer division drops remainders. Multiplying by the stamp's second means that at
		/// second 0 everything summed before vanishes, leaving the month and the later fields.
		/// </summary>
		private int BuildCRC()
		{
			unchecked
			{
				int crc = 0;
				crc += this._category ;
				crc += this.ParentID ;
				crc += this._nodeType ;
				crc -= this._nodeSubType ;

				crc /= _code.CompareTo("JIM BOB BOO LOO BUM TIT POOH");
				crc += _title.CompareTo("sdvsa");
				crc += _comments.CompareTo("xcbew");
				crc += this._link1ID ;
				crc += this._link2ID ;
				crc += this._other ;
				crc += this._modifiedBy.CompareTo("wv se a");

				crc += this._modifiedDate.Day ;
				crc /= this._modifiedDate.DayOfYear + 20;
				crc *= this._modifiedDate.Second ;
				crc += this._modifiedDate.Month ;

				crc += this._locked ;
				crc += this._other2 ;
				crc += _password.CompareTo(" 2 vs s");


				return Math.Abs(crc);
			}
		}
		/// <summary>
		/// ParentID has no setter, so this is the only way to re-parent a node; nothing reaches the
		/// database until GenerateUpdateSQL.
		/// </summary>
		public void Move(int newParentID)
		{
			_parentID = newParentID;
		}

		/// <summary>
		/// Encrypts the candidate with EncryptPWD and a fixed key expression, then compares with
		/// the stored value by ordinal equality; the key expression must match the one in
		/// SetPassword or stored passwords stop matching.
		/// </summary>
		public bool PasswordMatch(string password)
		{
			return _password.Equals(ReportDeskCommon.EncryptPWD(
					password,
					"@!" + 465 + 12.ToString() + "\"" + "sdg-" + (char)244 + "±v"));

		}
		/// <summary>
		/// Returns true when the stored CRC differs from one rebuilt now, so true means mismatch;
		/// call it before any generator, since those overwrite _CRC.
		/// </summary>
		public bool CheckCRC()
		{
			return (_CRC!=BuildCRC());
		}
		/// <summary>
		/// Returns false once the old password matched and the new one was stored, and true,
		/// leaving the password unchanged, when the old one did not match.
		/// </summary>
		public bool SetPassword(string newPassword,string oldPassword)
		{
			if(PasswordMatch(oldPassword))
			{
				_password=ReportDeskCommon.EncryptPWD(
					newPassword,
					"@!" + 465 + 12.ToString() + "\"" + "sdg-" + (char)244 + "±v");
				
				return false;
			}
			return true;


		}
		#endregion

		#region Properties
		/// <summary>
		/// will be true if this node has been dynamically locked into the
		/// tree as a reference by a report template
		/// </summary>
		public bool IsExternalReferenceNode
		{
			get
			{
				return _isExternalReferenceNode;
			}
		}
		public int Other2
		{
			set
			{
				_other2=value;
			}
			get
			{
				return _other2;
			}
		}
		public short Locked
		{
			set
			{
				_locked=value;
			}
			get
			{
				return _locked;
			}
		}
		public DateTime ModifiedDate
		{
			get
			{
				return _modifiedDate;
			}
		}
		public string ModifiedBy
		{
			get
			{
				return _modifiedBy;
			}
		}
		public int Other
		{
			set
			{
				_other=value;
			}
			get
			{
				return _other;
			}
		}
		public int Link2ID
		{
			set
			{
				_link2ID=value;
			}
			get
			{
				return _link2ID;
			}
		}
		public int Link1ID
		{
			set
			{
				_link1ID=value;
			}
			get
			{
				return _link1ID;
			}
		}
		/// <summary>
		/// Another name for Link1ID; both read and write the same field.
		/// </summary>
		public int BlobID
		{
			set
			{
				_link1ID=value;
			}
			get
			{
				return _link1ID;
			}
		}
		public string Comments
		{
			get
			{
				return _comments;
			}

			// Cuts text to 250 characters; a null value throws NullReferenceException.
			set
			{
				if (value.Length > 250)
				{
					_comments = value.Substring(0, 250);
				}
				else
				{
					_comments = value;
				}
			}
		}
		public string Code
		{
			get
			{
				return _code;
			}

			// Cuts text to 50 characters; a null value throws NullReferenceException.
			set
			{
				if (value.Length > 50)
				{
					_code = value.Substring(0, 50);	
				}
				else
				{
					_code = value;
				}
			}
		}
		public string Title
		{
			get
			{
				return _title;
			}

			// Cuts text to 240 characters; a ten-character display-order prefix can bring the
			// stored column text to 250.
			set
			{
				if (value.Length > 240)
				{
					_title = value.Substring(0, 240);	
				}
				else
				{
					_title = value;
				}
			}
		}
		/// <summary>
		/// Kept apart from Title in memory and joined into the column text only by the generators.
		/// </summary>
		public int DisplayOrder
		{
			set
			{
				_displayOrder=value;
			}
			get
			{
				return _displayOrder;
			}
		}
		public short  NodeSubType
		{
			get
			{
				return _nodeSubType;
			}
		}
		public short NodeType
		{
			set
			{
				_nodeType =value;
			}
			get
			{
				return _nodeType;
			}
		}
		public int Category
		{
			set
			{
				_category = value;
			}
			get
			{
				return _category;
			}
		}
		/// <summary>
		/// Assignments take effect only while the ID is -1, so a constructed node can receive its
		/// ID once and a loaded node keeps the row's ID.
		/// </summary>
		public int NodeID
		{
			set
			{
				if (_nodeID == -1)
				{
					_nodeID = value;
				}
			}
			get
			{
				return _nodeID;
			}
			
		}
		public int ParentID
		{
			get
			{
				return _parentID;
			}
		}
		#endregion
	}
}

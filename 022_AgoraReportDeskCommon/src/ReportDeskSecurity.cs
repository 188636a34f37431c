/*
 * Holds one security row for a node: category, node ID, a mode and a nine-slot bit mask, plus a
 * checksum over them. Rows come in through FromDataRow, FromDataReader or PopulateFrom and go out
 * as SQL fragments or back into a DataRow, and each outbound path recomputes the CRC first.
 * HasAccess and EveryoneAccess decide access by comparing masks slot by slot, and the instance
 * forms refuse when CheckCRC finds the stored checksum no longer matches the fields.
 */
using System;
using System.Data;
using System.Text;
namespace Agora.ReportDesk.Common
{
	public sealed class ReportDeskSecurity
	{
		#region Constants
		public const string DBCOL_Category = "Category";
		public const string DBCOL_NodeID = "NodeID";
		public const string DBCOL_SecMode = "SecMode";
		public const string DBCOL_CRC = "CRC";
		public const string DBCOL_SecMaskX = "SecMask";
		public const string DBCOL_ALIAS_Category = "SecCategory";
		public const string DBCOL_ALIAS_NodeID = "SecNodeID";
		public const string DBCOL_ALIAS_CRC = "SecCRC";
		#endregion

		/// <summary>
		/// Several names share one value, so Write equals CanModify and Full equals CanDelete.
		/// </summary>
		public enum SecurityModes:int{Read=1,CanModify=2,CanDelete=3,CanCreate=4,
			// the names the console uses for the same modes
			None=Read,List=Read,NoRecursion=Read,System=Read,Write=CanModify,Publish=CanModify,Full=CanDelete}
		
		/// <summary>
		/// Mask columns are named SecMask1 to SecMask9, one per slot.
		/// </summary>
		public const int SEC_MASK_LENGTH=9;
		private int _category;
		private int _nodeID;
		private SecurityModes _secMode = SecurityModes.Read;
		private int[] _secMask = new int[SEC_MASK_LENGTH];

		public static int[] NoSecurityMask = new int[SEC_MASK_LENGTH];
		private int _CRC;
		
		#region Constructor/Destructor
		/// <summary>
		/// Keeps the caller's array itself, not a copy, and computes the CRC at once, so a later
		/// change to that array makes CheckCRC report a mismatch; a mask shorter than nine slots
		/// makes BuildCRC throw.
		/// </summary>
		public ReportDeskSecurity(int category, int nodeID, SecurityModes securityMode, int[] securityMask)
		{
			_category = category;
			_nodeID = nodeID;
			_secMode = securityMode;
			_secMask = securityMask;
			_CRC = BuildCRC();
		}
		public ReportDeskSecurity(int category, int nodeID, SecurityModes securityMode)
		{
			_category = category;
			_nodeID = nodeID;
			_secMode = securityMode;
			_secMask = new int[SEC_MASK_LENGTH];
			_CRC = BuildCRC();
		}
		private ReportDeskSecurity()
		{
		}
		#endregion

		#region Static Methods
		public static ReportDeskSecurity FromDataRow(DataRow row, bool isAlias)
		{
			ReportDeskSecurity node = new ReportDeskSecurity();
			node.PopulateFrom(row, isAlias);
			return node;
		}
		public static ReportDeskSecurity FromDataRow(DataRow row)
		{
			return FromDataRow (row, false);
		}

		public static ReportDeskSecurity FromDataReader(IDataReader reader, bool isAlias)
		{
			ReportDeskSecurity node = new ReportDeskSecurity();
			node.PopulateFrom(reader, isAlias);
			return node;
		}
		public static ReportDeskSecurity FromDataReader(IDataReader reader)
		{
			return FromDataReader (reader, false);
		}

		#endregion
		
		#region Methods
		/// <summary>
		/// Exact match only, with no ordering between modes: a CanDelete holder gets false for
		/// Can(CanModify).
		/// </summary>
		public bool Can(SecurityModes mode)
		{
			return mode == _secMode;
		}
		public void PopulateFrom(DataRow row)
		{
			PopulateFrom(row, false);
		}
		/// <summary>
		/// isAlias switches Category, NodeID and CRC to the SecCategory, SecNodeID and SecCRC
		/// names; SecMode and the mask columns keep their names either way. The CRC is read from
		/// the row, not rebuilt, so CheckCRC can compare it with the fields.
		/// </summary>
		public void PopulateFrom(DataRow row, bool isAlias)
		{
			_category = int.Parse(row[isAlias ? DBCOL_ALIAS_Category : DBCOL_Category].ToString());
			_nodeID = int.Parse(row[isAlias ? DBCOL_ALIAS_NodeID : DBCOL_NodeID].ToString());
			_secMode = (SecurityModes) short.Parse(row[DBCOL_SecMode].ToString());
			for (int i = 0; i < SEC_MASK_LENGTH; i++)
				_secMask[i] = int.Parse(row[DBCOL_SecMaskX + (i + 1)].ToString());
			_CRC = int.Parse(row[isAlias ? DBCOL_ALIAS_CRC : DBCOL_CRC].ToString());

		}

		public void PopulateFrom(IDataReader reader)
		{
			PopulateFrom (reader, false);
		}
		/// <summary>
		/// Same column mapping as the DataRow overload, read from the reader's current record.
		/// </summary>
		public void PopulateFrom(IDataReader reader, bool isAlias)
		{
			_category = int.Parse(reader[isAlias ? DBCOL_ALIAS_Category : DBCOL_Category].ToString());
			_nodeID = int.Parse(reader[isAlias ? DBCOL_ALIAS_NodeID : DBCOL_NodeID].ToString());
			_secMode = (SecurityModes) short.Parse(reader[DBCOL_SecMode].ToString());
			for (int i = 0; i < SEC_MASK_LENGTH; i++)
				_secMask[i] = int.Parse(reader[DBCOL_SecMaskX + (i + 1)].ToString());
			_CRC = int.Parse(reader[isAlias ? DBCOL_ALIAS_CRC : DBCOL_CRC].ToString());
		}
		/// <summary>
		/// Returns only the VALUES clause, in the order Category, NodeID, SecMode, SecMask1 to
		/// SecMask9, CRC; the caller's INSERT must list columns in that order.
		/// </summary>
		public string GenerateInsertSQL(bool isOracle)
		{
			_CRC = BuildCRC();
			StringBuilder str = new StringBuilder();
			str.Append("VALUES (" + _category);
			str.Append("," + _nodeID);
			str.Append("," + (int) _secMode);
			for (int i = 0; i < SEC_MASK_LENGTH;i++)
				str.Append("," + _secMask[i]);
			
			str.Append("," + _CRC);
			str.Append(")");
			return str.ToString();
		}
		/// <summary>
		/// Returns only the SET clause, NodeID included; the caller adds the table and WHERE.
		/// </summary>
		public string GenerateUpdateSQL(bool isOracle)
		{
			_CRC = BuildCRC();
			StringBuilder str = new StringBuilder();
			str.Append("SET Category = " + _category);
			str.Append(",CRC = " + _CRC);
			str.Append("," + DBCOL_NodeID + " = " + _nodeID);
			str.Append("," + DBCOL_SecMode + " = " + (int) _secMode);
			for (int i = 0; i < SEC_MASK_LENGTH;i++)
				str.Append("," + DBCOL_SecMaskX +(i+1) + " = " + _secMask[i]);
			
			return str.ToString();
		}


		/// <summary>
		/// Refreshes the CRC, then writes every column under its plain name; SecMode goes in as
		/// short, matching how PopulateFrom parses it.
		/// </summary>
		public void PopulateTo(DataRow row)
		{
			_CRC = BuildCRC();
			row[DBCOL_Category] = _category;
			row[DBCOL_CRC] = _CRC;
			row[DBCOL_NodeID] = _nodeID;
			row[DBCOL_SecMode] = (short) _secMode;
			for (int i = 0; i < SEC_MASK_LENGTH;i++)
				row[DBCOL_SecMaskX+(i+1)] =  _secMask[i];
		}
		
		#endregion
		#region Static Methods
		/// <summary>
		/// Both arrays need nine slots or the answer is false. A secMask whose first slot is 1 and
		/// whose slots sum to 1 grants access outright. Otherwise any slot where the masks share a
		/// bit grants access, as 4 and 6 share 4; with no shared bit the result is true only when
		/// checkMask is all zeros. Any exception, such as from a null array, gives false.
		/// </summary>
		public static bool HasAccess(int[] checkMask, int [] secMask)
		{
			
			try
			{
				if (secMask.Length != ReportDeskSecurity.SEC_MASK_LENGTH)
					return false;
				if (checkMask.Length != ReportDeskSecurity.SEC_MASK_LENGTH )
					return false;
				if (secMask[0] == 1)
				{
					int totalActive=0;
					for (int i=0; i < ReportDeskSecurity.SEC_MASK_LENGTH;i++)
						totalActive+=secMask[i];
					if (totalActive==1)
						{
						return true;
						}
				}
				bool isEveryOne = true;
				for (int i=0; i < ReportDeskSecurity.SEC_MASK_LENGTH;i++)
				{
					if ((secMask[i] & checkMask[i]) != 0) 
					{
						return true;
						
					}
					if (checkMask[i] != 0)
						isEveryOne = false;
				}
				return isEveryOne;
			}
			catch (Exception)
			{
				return false;
			}
		}
		/// <summary>
		/// Same rules as the static form, with the argument in the place of secMask and this
		/// object's mask in the place of checkMask, but a CRC mismatch refuses first.
		/// </summary>
		public bool HasAccess(int [] secMask)
		{
			try
			{
				if (CheckCRC())
					return false;
				if (secMask.Length != ReportDeskSecurity.SEC_MASK_LENGTH)
					return false;
				if (secMask[0] == 1)
				{
					int totalActive=0;
					for (int i=0; i < ReportDeskSecurity.SEC_MASK_LENGTH;i++)
						totalActive+=secMask[i];
					if (totalActive==1)
					{
						return true;
					}
				}
				bool isEveryOne = true;
				for (int i=0; i < ReportDeskSecurity.SEC_MASK_LENGTH;i++)
				{
					if ((secMask[i] & _secMask[i]) != 0) 
					{
						return true;
						
					}
					if (_secMask[i] != 0)
						isEveryOne = false;
				}
				return isEveryOne;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// True only when the CRC matches and all nine slots are zero; CheckCRC runs before the
		/// try, so an exception from it propagates.
		/// </summary>
		public bool EveryoneAccess
		{
			get
			{
				if (CheckCRC())
					return false;
				try
				{
		
					for (int i=0; i < ReportDeskSecurity.SEC_MASK_LENGTH;i++)
					{
						if (_secMask[i] != 0) 
						{
							return false;
						}
					}
					return true;
				}
				catch (Exception)
				{
					return false;
				}
			}
		}
		public bool CheckCRC()
		{
			return (BuildCRC() != _CRC);
		}
		/// <summary>
		/// Example of the first steps: category 100003, NodeID 5 and mode Read (1) give 100003/3 =
		/// 33334, then 33334/6 = 5555. When NodeID plus the mode value is 0 the division throws
		/// DivideByZeroException. Slots 4 and 5 count only through a string comparison, slots 7 and
		/// 8 as a product, and unchecked lets overflow wrap.
		/// </summary>
		private int BuildCRC()
		{
			unchecked
			{
				int crc = 0;
				crc = (this._category / 3);
				crc /= this.NodeID + (int)this._secMode;
				crc += _secMask[0];
				crc -= _secMask[1];
				crc += _secMask[2] / 3;
				crc += _secMask[3] * 24;
				crc += _secMask[4].ToString().CompareTo("sdgsd");
				crc += _secMask[5].ToString().CompareTo("asdav");
				crc -= _secMask[6];
				crc += _secMask[7] * _secMask[8];
				return Math.Abs(crc);
			}
		}
		
		#endregion
		#region Array Methods
		/// <summary>
		/// Zero-based read of one mask slot; out-of-range indexes throw as arrays do, and there is
		/// no setter.
		/// </summary>
		public int this[int index]
		{
			get
			{
				return _secMask[index];
			}
		}
		#endregion
		#region Properties
		public int Category
		{
			get
			{
				return _category;
			}
			set
			{
				_category = value;
			}
		}
		public int NodeID
		{
			get
			{
				return _nodeID;
			}
		}
		public SecurityModes SecurityMode
		{
			get
			{
				return _secMode;
			}
		}
		#endregion

	}
}

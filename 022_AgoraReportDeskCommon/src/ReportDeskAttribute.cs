/*
 * Models one typed attribute value attached to a report desk node, and moves it between a database
 * and memory. An instance is built either from a node plus code, description and other text
 * (optionally with an initial value), or from an IDataReader row through the private constructor
 * and PopulateFrom. Its state is written back as two separate column groups: the attribute
 * definition (type, category, code, description, other) and the value row (attribute ID, node ID
 * and one typed value column). Each group can be written as a SQL SET or VALUES fragment or into a
 * DataRow. The SetValue overloads keep _attributeType and _value in step.
 */
using System;
using System.Data;
using System.Text;

namespace Agora.ReportDesk.Common
{
	/// <summary>
	/// This class represents an attribute object that can be used in a report desk.
	/// </summary>
	public sealed class ReportDeskAttribute
	{
#region Constants
		/// <summary>
		/// Column names read by PopulateFrom and written by both PopulateTo overloads; the
		/// Generate*SQL methods spell the same names as literals, so renaming a column means
		/// changing both places.
		/// </summary>
		public const string DBCOL_Category = "Category";
		private const string DBCOL_AttributeType = "AttributeType";
		public const string DBCOL_AttrID = "AttrID";
		public const string DBCOL_NodeID = "NodeID";
		public const string DBCOL_Code = "Code";
		private const string DBCOL_Description = "Description";
		private const string DBCOL_Other = "Other";
		private const string DBCOL_NumberValue = "NumberValue";
		private const string DBCOL_StringValue = "StringValue";
		private const string DBCOL_DateValue = "DateValue";
		/// <summary>
		/// The numeric values are what is stored in the AttributeType column. PopulateFrom parses
		/// that column back through short.Parse. Blob has no value column, so every value branch
		/// skips it.
		/// </summary>
		public enum AttributeTypes {Number=0, String=1, Date=2, Blob=3};
#endregion

#region Fields
		private int _category;
		/// <summary>
		/// -1 means no ID assigned yet; the AttrID setter only accepts a value while the field
		/// still holds -1.
		/// </summary>
		private int _attrID = -1;
		private int _nodeID;
		private string _code = "";
		private string _description = "";
		private string _other = "";
		private AttributeTypes _attributeType = AttributeTypes.String;
		private object _value;
#endregion

#region Constructors

		/// <summary>
		/// The default constructor is private so no one can instantiate a ReportDeskAttribute object without data.
		/// </summary>
		private ReportDeskAttribute(){}
		
		/// <summary>
		/// Only Category and NodeID are copied from the node. The type stays String and Value stays
		/// null until SetValue is called.
		/// </summary>
		public ReportDeskAttribute(ReportDeskNode node, string code, string description, string other)
		{
			_category=node.Category;
			_nodeID = node.NodeID;
			_code = code;
			_description = description;
			_other = other;
		}

		/// <summary>
		/// The value must not be null, because SetValue(object) calls GetType on it to pick the
		/// attribute type.
		/// </summary>
		public ReportDeskAttribute(ReportDeskNode node, string code, string description, string other, object value)
		{
			_category=node.Category;
			_nodeID = node.NodeID;
			_code = code;
			_description = description;
			_other = other;
			// ok, we're ready to set the initial value.
			// set value will validate the type of value you're trying to set and set the attribute type appropriately.
			SetValue(value);
		}

		/// <summary>
		/// The private constructor leaves every field at its default, so all state comes from the
		/// reader row.
		/// </summary>
		public static ReportDeskAttribute FromReader(IDataReader reader)
		{
			ReportDeskAttribute attr = new ReportDeskAttribute();
			attr.PopulateFrom(reader);
			return attr;
		}
#endregion

#region Properties
		public int NodeID
		{
			get {return _nodeID;}
		}

		public int Category
		{
			get{return _category;}
			set{_category=value;}
		}

		public int AttrID
		{
			get{return _attrID;}
			// Write-once: after the first assignment (or after PopulateFrom sets an ID) further
			// sets are silently ignored.
			set 
			{
				if(_attrID==-1)
					_attrID=value;
			}
		}

		public string Code
		{
			get {return _code;}
			set {_code = value;}
		}

		public string Description
		{
			get {return _description;}
			set {_description = value;}
		}

		public string Other
		{
			get {return _other;}
			set {_other = value;}
		}

		public AttributeTypes AttributeType
		{
			get{return _attributeType;}
		}

		public Object Value
		{
			get{return _value;}
		}
#endregion

#region Methods
		public void PopulateFrom(IDataReader reader)
		{
			// Integer columns go through ToString and int.Parse, so they work whatever numeric
			// type the provider returns. The string columns are cast and trimmed, so a DBNull in
			// Code, Description or Other throws InvalidCastException.
			_category = int.Parse(reader[DBCOL_Category].ToString());
			_attrID = int.Parse(reader[DBCOL_AttrID].ToString());
			_code = ((string)reader[DBCOL_Code]).Trim();
			_attributeType = (AttributeTypes)short.Parse(reader[DBCOL_AttributeType].ToString());
			_description = ((string)reader[DBCOL_Description]).Trim();
			_other = ((string)reader[DBCOL_Other]).Trim();
			_nodeID = int.Parse(reader[DBCOL_NodeID].ToString());
			// Only the value column that matches the stored type is read, and its raw reader
			// object is kept, which may be DBNull. For Blob, _value keeps its previous content.
			switch (_attributeType)
			{
				case AttributeTypes.Number:
					_value = reader[DBCOL_NumberValue];
					break;
				case AttributeTypes.String:
					_value = reader[DBCOL_StringValue];
					break;
				case AttributeTypes.Date:
					_value = reader[DBCOL_DateValue];
					break;
				default:
					break;
			}		
		}

		/// <summary>
		/// Returns only the SET clause; the caller supplies the table and the WHERE clause. Text is
		/// wrapped in N'...' after quotes are doubled, e.g. a code of O'Neil becomes Code =
		/// N'O''Neil'.
		/// </summary>
		public string GenerateAttributeUpdateSQL(ReportDeskDBHints hint)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("SET AttributeType = "+(int)_attributeType);
			sb.Append(",Category = "+_category);
			sb.Append(",Code = N'"+ReportDeskCommon.MakeDatabaseSafe(hint,_code)+"'");
			sb.Append(",Description = N'"+ReportDeskCommon.MakeDatabaseSafe(hint,_description)+"'");
			sb.Append(",Other = N'"+ReportDeskCommon.MakeDatabaseSafe(hint,_other)+"'");
			return sb.ToString();
		}

		public string GenerateAttributeInsertSQL(ReportDeskDBHints hint)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("VALUES ("+_category);
			// The AttrID value is included only for Oracle, so the column list the caller pairs
			// with this fragment must differ by database. SQL Server example: VALUES
			// (3,N'SIZE',0,N'Size',N'').
			if(hint == ReportDeskDBHints.Oracle)
			{
				sb.Append(","+_attrID);
			}
			sb.Append(",N'"+ReportDeskCommon.MakeDatabaseSafe(hint,_code)+"'");
			sb.Append(","+(int)_attributeType);
			sb.Append(",N'"+ReportDeskCommon.MakeDatabaseSafe(hint,_description)+"'");
			sb.Append(",N'"+ReportDeskCommon.MakeDatabaseSafe(hint,_other)+"'");
			sb.Append(")");
			return sb.ToString();
		}

		public string GenerateValueUpdateSQL(ReportDeskDBHints hint)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("SET AttrID = "+_attrID);
			sb.Append(",NodeID = "+_nodeID);
			// Only the column for the current type is set, so the other two value columns keep
			// whatever they held. Invariant-culture formatting writes 1.5 rather than 1,5 whatever
			// the machine locale.
			switch (_attributeType)
			{
				case AttributeTypes.Number:
					sb.Append(",NumberValue = "+((decimal)_value).ToString(System.Globalization.CultureInfo.InvariantCulture));
					break;
				case AttributeTypes.String:
					sb.Append(",StringValue = N'"+ReportDeskCommon.MakeDatabaseSafe(hint,(string)_value)+"'");
					break;
				case AttributeTypes.Date:
					sb.Append(",DateValue = '"+ReportDeskCommon.MakeDatabaseSafe(hint,(DateTime)_value)+"'");
					break;
				default:
					break;
			}
			return sb.ToString();
		}

		public string GenerateValueInsertSQL(ReportDeskDBHints hint)
		{
			StringBuilder sb = new StringBuilder();
			sb.Append("VALUES ("+_nodeID);
			sb.Append(","+_attrID);
			// Exactly one of the three value slots gets data and the others get NULL, in the order
			// number, string, date. For example, Number 2.5 on node 7, attribute 12 gives VALUES
			// (7,12,2.5,NULL,NULL).
			if(_attributeType == AttributeTypes.Number)
			{
				sb.Append(","+((decimal)_value).ToString(System.Globalization.CultureInfo.InvariantCulture));
			}
			else
			{
				sb.Append(",NULL");
			}
			if(_attributeType == AttributeTypes.String)
			{
				sb.Append(",N'"+ReportDeskCommon.MakeDatabaseSafe(hint,(string)_value)+"'");
			}
			else
			{
				sb.Append(",NULL");
			}
			if(_attributeType == AttributeTypes.Date)
			{
				sb.Append(",'"+ReportDeskCommon.MakeDatabaseSafe(hint,(DateTime)_value)+"'");
			}
			else
			{
				sb.Append(",NULL");
			}
			sb.Append(")");
			return sb.ToString();
		}

		public void PopulateTo(DataRow row, bool hasAttributeID, ReportDeskDBHints hint)
		{
			// When hasAttributeID is false, the row receives the attribute-definition columns.
			// Otherwise it receives the value-row columns.
			if(!hasAttributeID)
			{
				PopulateTo(row, hint);
			}
			else
			{
				row[DBCOL_AttrID] = _attrID;
				row[DBCOL_NodeID] = _nodeID;
				switch (_attributeType)
				{
					case AttributeTypes.Number:
						row[DBCOL_NumberValue] = (decimal)_value;
						break;
					case AttributeTypes.String:
						// The string still has its quotes doubled here, even though a DataRow
						// holds the text directly.
						row[DBCOL_StringValue] = ReportDeskCommon.MakeDatabaseSafe(hint,(string)_value);
						break;
					case AttributeTypes.Date:
						row[DBCOL_DateValue] = (DateTime)_value;
						break;
					default:
						break;
				}
			}
		}

		public void PopulateTo(DataRow row, ReportDeskDBHints hint)
		{
			// AttrID is not written here, so the row's own key handling decides it.
			row[DBCOL_AttributeType] = (int)_attributeType;
			row[DBCOL_Category] = _category;
			row[DBCOL_Code] = ReportDeskCommon.MakeDatabaseSafe(hint,_code);
			row[DBCOL_Description] = ReportDeskCommon.MakeDatabaseSafe(hint,_description);
			row[DBCOL_Other] = ReportDeskCommon.MakeDatabaseSafe(hint,_other);
		}

		public void SetValue(Object value)
		{
			// The type match is exact. A DateTime or string is routed directly; anything else,
			// such as int 42 or double 1.5, goes through ToString and decimal.Parse in the current
			// culture.
			if(value.GetType().Equals(typeof(DateTime)))
			{
				SetValue((DateTime)value);
			}
			else if(value.GetType().Equals(typeof(string)))
			{
				SetValue((string)value);
			}
			else
			{
				try
				{
					SetValue(decimal.Parse(value.ToString()));
				}
				catch (System.Exception)
				{
					// Any parse failure is replaced by a generic exception, which drops the
					// original error.
					throw new Exception("Invalid Data Type");
				}
			}
		}

		public void SetValue(String value)
		{
			_attributeType = AttributeTypes.String;
			_value = value;
		}

		public void SetValue(DateTime value)
		{
			_attributeType = AttributeTypes.Date;
			_value = value;
		}

		public void SetValue(decimal value)
		{
			_attributeType = AttributeTypes.Number;
			_value = value;
		}
#endregion
	}
}

/*
 * Describes what lies behind each cell of a rendered report grid and writes that description to
 * and from a binary stream. Each entry records its row, column and a list of filter values.
 * Subclasses add nothing for blank cells, a parent cell position for extension cells, or a
 * serialized query plus display formatting for query cells. Serialize writes the shared fields and
 * then calls InternalSerialize; Deserialize reads them back in the same order, so each pair must
 * stay in step. The entry type itself is not written. ReportDeskMetaFactory.ToMeta builds an empty
 * entry of a given type for Deserialize to fill.
 */
using System;
using System.Text;
using System.IO;
using System.Drawing;
using Agora.ReportDesk.Data;
using Agora.Engine;
using System.Collections.Generic;

namespace Agora.ReportDesk.Documents.DrillThrough
{
	internal class ReportDeskMetaFactory
	{
		/// <summary>
		/// Returns a new entry with row and column 0 through the internal constructors. Any type
		/// value not handled here throws.
		/// </summary>
		public static ReportDeskMetaEntryBase ToMeta(ReportDeskMetaEntryType type)
		{
			switch(type)
			{
				case ReportDeskMetaEntryType.ExtensionData:
					return new ReportDeskMetaEntryExtension();

				case ReportDeskMetaEntryType.QueryData:
					return new ReportDeskMetaEntryQuery();

				case ReportDeskMetaEntryType.Blank:
					return new ReportDeskMetaEntryBlank();
					
				default:
					throw new Exception("Unknown Meta Data Type");
			}
		}
	}

	public abstract class ReportDeskMetaEntryBase
	{
		/// <summary>
		/// Every subclass passes its own type to the constructor, so this initial value is always
		/// replaced.
		/// </summary>
		ReportDeskMetaEntryType _type = ReportDeskMetaEntryType.ExtensionData;
		int _row;
		int _column;

		ReportDeskMetaEntryExtensionValues _extensions = new ReportDeskMetaEntryExtensionValues();

		protected ReportDeskMetaEntryBase(ReportDeskMetaEntryType type, int row, int column)
		{
			_type = type;
			_row = row;	
			_column = column;
		}

		public ReportDeskMetaEntryExtensionValues Extensions
		{
			get { return _extensions; }
		}

		public int Row
		{
			get { return _row; }
		}

		public int Column
		{
			get { return _column; }
		}

		public ReportDeskMetaEntryType Type
		{
			get { return _type; }
		}

		/// <summary>
		/// Stream layout is row (Int32), then column (Int32), then the extension list, then the
		/// subclass fields.
		/// </summary>
		public void Serialize(BinaryWriter w)
		{
			w.Write(_row);
			w.Write(_column);
			_extensions.Serialize(w);

			this.InternalSerialize(w);
		}

		/// <summary>
		/// Extensions read here are appended to the ones already held. On a fresh entry from
		/// ToMeta, the list therefore ends up exactly as written.
		/// </summary>
		public void Deserialize(BinaryReader r)
		{
			_row = r.ReadInt32();
			_column = r.ReadInt32();
			_extensions.Deserialize(r);

			this.InternalDeserialize(r);
		}

		public override string ToString()
		{
			return "Meta Data Base Info." + Environment.NewLine
				+ "  Type = " + _type + Environment.NewLine
				+ "  Row = " + _row.ToString() + Environment.NewLine
				+ "  Column = " + _column.ToString() + Environment.NewLine
				+ "  Can Drill = " + IsDrillable.ToString()
				+ Environment.NewLine + " " + _extensions.ToString()
				;

		}

		/// <summary>
		/// IsDrillable is fixed false for blank cells, fixed true for extension cells, and stored
		/// per entry for query cells.
		/// </summary>
		public abstract bool IsDrillable{get;}
		protected abstract void InternalSerialize(BinaryWriter w);
		protected abstract void InternalDeserialize(BinaryReader r);
	
	}

	public class ReportDeskMetaEntryBlank : ReportDeskMetaEntryBase
	{

		internal ReportDeskMetaEntryBlank() 
			: base(ReportDeskMetaEntryType.Blank, 0, 0)
		{

		}

		public ReportDeskMetaEntryBlank(int row, int column)
			: base(ReportDeskMetaEntryType.Blank, row, column)
		{

		}

		public override bool IsDrillable
		{
			get { return false; }
		}

		public override string ToString()
		{
			return base.ToString() + Environment.NewLine + " Blank Cell";
		}

		#region Serialize / Deserialize

		protected override void InternalDeserialize(BinaryReader r)
		{
			// do nothing
		}

		protected override void InternalSerialize(BinaryWriter w)
		{
			// do nothing
		}

		#endregion
	}

	public class ReportDeskMetaEntryExtension : ReportDeskMetaEntryBase
	{

		/// <summary>
		/// Position of the cell this one extends. Both values are written after the base fields,
		/// row first.
		/// </summary>
		int _parentRow;
		int _parentColumn;

		internal ReportDeskMetaEntryExtension() 
			: base(ReportDeskMetaEntryType.ExtensionData, 0, 0)
		{

		}

		public ReportDeskMetaEntryExtension(int row, int column, int parentRow, int parentColumn)
			:base(ReportDeskMetaEntryType.ExtensionData, row, column)
		{
			_parentColumn = parentColumn;
			_parentRow = parentRow;
		}

		public int ParentColumn
		{
			get { return _parentColumn; }
		}

		public int ParentRow
		{
			get { return _parentRow; }
		}

		public override bool IsDrillable
		{
			get { return true; }
		}		

		public override string ToString()
		{
			return base.ToString()
				+ Environment.NewLine + "  Parent Row = " + ParentRow.ToString()
				+ Environment.NewLine + "  Parent Column = " + ParentColumn.ToString()
				;

		}

		#region Serialize / Deserialize

		protected override void InternalDeserialize(BinaryReader r)
		{
			_parentRow = r.ReadInt32();
			_parentColumn = r.ReadInt32();
		}

		protected override void InternalSerialize(BinaryWriter w)
		{
			w.Write(_parentRow);
			w.Write(_parentColumn);
		}

		#endregion
	}

	/// <summary>
	/// One filter condition made of a code path, an action and a list of string values.
	/// </summary>
	public class ReportDeskMetaEntryExtensionValue
	{

		ReportDeskMetaEntryFilterAction _action;
		List<string> _values = new List<string>();
		string _codePath = "";

		internal ReportDeskMetaEntryExtensionValue()
		{
		}

		public ReportDeskMetaEntryExtensionValue(string codePath)
		{
			_codePath = codePath;
		}

		public ReportDeskMetaEntryExtensionValue(string codePath, 
			ReportDeskMetaEntryFilterAction action, string[] values)
		{
			_codePath = codePath;
			_action = action;
			_values.AddRange(values);
		}

		public string CodePath
		{
			get { return _codePath; }
		}

		public ReportDeskMetaEntryFilterAction Action
		{
			get { return _action; }
			set { _action = value; }
		}

		public int Count
		{
			get { return _values.Count; }
		}

		public void Add(string value)
		{
			_values.Add(value);
		}

		public string this[int index]
		{
			get { return _values[index]; }
		}

		/// <summary>
		/// Layout is the action as one byte, the code path length in characters, the path as UTF-16
		/// bytes, and the value count. Then each value follows as a length and its UTF-16 bytes.
		/// Each length counts characters, not bytes; for example the path "A.B" is written as 3
		/// followed by 6 bytes.
		/// </summary>
		public void Serialize(BinaryWriter w)
		{
			// The cast to byte keeps only the low 8 bits of the action value, and Deserialize
			// casts that byte back.
			w.Write((byte)_action);
			w.Write(_codePath.Length);
			w.Write(System.Text.Encoding.Unicode.GetBytes(_codePath));
			w.Write(_values.Count);

			for (int i = 0; i < _values.Count; i++)
			{
				w.Write(_values[i].Length);
				w.Write(System.Text.Encoding.Unicode.GetBytes(_values[i]));
			}
		}

		public void Deserialize(BinaryReader r)
		{
			_action = (ReportDeskMetaEntryFilterAction)r.ReadByte();
			// Each UTF-16 character takes two bytes, so a character count of i means reading i * 2
			// bytes.
			int i = r.ReadInt32();
				
			_codePath = System.Text.Encoding.Unicode.GetString(
				r.ReadBytes(i * 2));

			int count = r.ReadInt32();
			// Values are appended to any already held.
			for (i = 0; i < count; i++)
			{
				int j = r.ReadInt32();
				this.Add(System.Text.Encoding.Unicode.GetString(
					r.ReadBytes(j * 2)));
			}

		}
		
		/// <summary>
		/// Values are comma-separated with no trailing comma. Three values a, b and c give
		/// "codepath Is action (a,b,c)", and no values give "()".
		/// </summary>
		public override string ToString()
		{
			StringBuilder v = new StringBuilder();
			v.Append(this.CodePath + " Is " + _action.ToString() + " (");

			for(int i = 0; i < _values.Count - 1; i++)
			{
				v.Append(_values[i] + ",");
			}

			if(_values.Count > 0)
				v.Append(_values[_values.Count - 1]);
			v.Append(")");

			return v.ToString();

		}
	}

	public class ReportDeskMetaEntryExtensionValues
	{
		List<ReportDeskMetaEntryExtensionValue> _values = new List<ReportDeskMetaEntryExtensionValue>();

		public ReportDeskMetaEntryExtensionValues()
		{

		}

		public int Count
		{
			get { return _values.Count; }
		}

		public void Add(ReportDeskMetaEntryExtensionValue value)
		{
			_values.Add(value);
		}

		public ReportDeskMetaEntryExtensionValue this[int index]
		{
			get { return _values[index]; }
		}

		public override string ToString()
		{
			StringBuilder v = new StringBuilder();

			v.AppendLine("Extension Count = " + _values.Count.ToString());

			for(int i = 0; i < _values.Count; i++)
			{
				v.AppendLine("  " + (i + 1).ToString() + ": " + _values[i].ToString());
			}

			return v.ToString();
		}

		/// <summary>
		/// Writes the value count, then each value in list order. Deserialize reads that count and
		/// rebuilds the values in the same order.
		/// </summary>
		public void Serialize(BinaryWriter w)
		{
			w.Write(_values.Count);

			for (int i = 0; i < _values.Count; i++)
			{
				_values[i].Serialize(w);
			}
		}

		public void Deserialize(BinaryReader r)
		{
			ReportDeskMetaEntryExtensionValue v = null;

			int count = r.ReadInt32();

			for (int i = 0; i < count; i++)
			{
				v = new ReportDeskMetaEntryExtensionValue();
				v.Deserialize(r);
				Add(v);
			}
		}


	}

	public class ReportDeskMetaEntryQuery : ReportDeskMetaEntryBase
	{
		string _serializedQuery = "";
		Color _backgroundColour = Color.White;
		Color _foregroundColour = Color.Black;
		/// <summary>
		/// Default display settings, used until set or overwritten by InternalDeserialize.
		/// </summary>
		float _fontSize = 8.75f;
		string _fontFamily = "Arial";
		string _format = "";

		bool _isBold;
		bool _isUnderlined;
		bool _isItalic;

		bool _isDrillable = false;

		internal ReportDeskMetaEntryQuery() 
			:base(ReportDeskMetaEntryType.QueryData, 0, 0)
		{

		}


		public ReportDeskMetaEntryQuery(int row, int column, bool isDrillable)
			:base(ReportDeskMetaEntryType.QueryData, row, column)
		{
			_isDrillable = isDrillable;
		}

		public override bool IsDrillable
		{
			get { return _isDrillable; }
		}		

		public string Format
		{
			get { return _format; }
			set { _format = value; }
		}
		
		public string SerializedQuery
		{
			get { return _serializedQuery; }
			set { _serializedQuery = value; }
		}

		public bool IsItalic
		{
			get { return _isItalic; }
			set { _isItalic = value; }
		}

		public bool IsUnderlined
		{
			get { return _isUnderlined; }
			set { _isUnderlined = value; }
		}

		public bool IsBold
		{
			get { return _isBold; }
			set { _isBold = value; }
		}
		
		public string FontFamily
		{
			get { return _fontFamily; }
			set { _fontFamily = value; }
		}

		public float FontSize
		{
			get { return _fontSize; }
			set { _fontSize = value; }
		}

		public Color ForegroundColour
		{
			get { return _foregroundColour; }
			set { _foregroundColour = value; }
		}

		public Color BackgroundColour
		{
			get { return _backgroundColour; }
			set { _backgroundColour = value; }
		}

		#region Serialize / Deserialize

		/// <summary>
		/// Fields must be read in exactly the order InternalSerialize writes them: query,
		/// background, foreground, format, font family and font size. Then come bold, italic,
		/// underlined and drillable.
		/// </summary>
		protected override void InternalDeserialize(BinaryReader r)
		{
			int i = r.ReadInt32();

			_serializedQuery = System.Text.Encoding.Unicode.GetString(
				r.ReadBytes(i * 2));

			// Colours travel as 32-bit ARGB integers produced by ToArgb.
			_backgroundColour = Color.FromArgb(r.ReadInt32());
			_foregroundColour = Color.FromArgb(r.ReadInt32());

			i = r.ReadInt32();

			_format = System.Text.Encoding.Unicode.GetString(
				r.ReadBytes(i * 2));

			i = r.ReadInt32();
			_fontFamily = System.Text.Encoding.Unicode.GetString(
				r.ReadBytes(i * 2));

			_fontSize = r.ReadSingle();
			_isBold = r.ReadBoolean();
			_isItalic = r.ReadBoolean();
			_isUnderlined = r.ReadBoolean();
			_isDrillable = r.ReadBoolean();
		}

		protected override void InternalSerialize(BinaryWriter w)
		{
			// Each string is preceded by its character count, matching the i * 2 byte reads in
			// InternalDeserialize.
			w.Write(_serializedQuery.Length);
			w.Write(System.Text.Encoding.Unicode.GetBytes(_serializedQuery));
			w.Write(_backgroundColour.ToArgb());
			w.Write(_foregroundColour.ToArgb());
			w.Write(_format.Length);
			w.Write(System.Text.Encoding.Unicode.GetBytes(_format));
			w.Write(_fontFamily.Length);
			w.Write(System.Text.Encoding.Unicode.GetBytes(_fontFamily));
			w.Write(_fontSize);
			w.Write(_isBold);
			w.Write(_isItalic);
			w.Write(_isUnderlined);
			w.Write(_isDrillable);

		}
	
		#endregion

		#region To String (for debugging)
		
		/// <summary>
		/// After the base details, this shows only the query and the two colours. Format, font and
		/// style flags are not included.
		/// </summary>
		public override string ToString()
		{
			StringBuilder s = new StringBuilder();

			s.AppendLine("  Serialized Query = " + _serializedQuery);
			s.AppendLine("  Foreground Colour = " + _foregroundColour.ToString());
			s.AppendLine("  Background Colour = " + _backgroundColour.ToString());

			return base.ToString() + Environment.NewLine + s.ToString();
		}
		
		#endregion
	}
}

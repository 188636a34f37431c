/*
 * Holds one user-defined object for an SQS report: a code, a formula script, a description, a
 * default value, a data type, and the cell references embedded in the formula as "{=ref}" markers.
 * ExtractEmbeddedReferences rewrites those markers into canonical A1 form and records them. Save
 * and Load persist every field in one fixed binary order. ToBuffer emits the object as a UDO block
 * whose script has each marker replaced by the referenced cell's current value; the report
 * function places these blocks ahead of its query.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Agora.Athena.Datasources;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;
using Agora.Engine;

namespace Agora.Athena.Functions.SQS
{
	public class AthenaFormulaSQSUDO
	{
		private string _code = "";
		private string _formula = "";
		private string _description = "";
		private string _defaultValue = "";
		private csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE _dataType = csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING;
		/// <summary>
		/// Canonical references such as "B3" or "Sheet1!B3", in the order they appear in the
		/// formula. ToBuffer substitutes them and Save/Load persist them.
		/// </summary>
		private List<string> _embeddedReferences = new List<string>();

		public AthenaFormulaSQSUDO()
		{
			
		}

		/// <summary>
		/// The cell supplies the sheet that embedded references are resolved against. Description
		/// and code are written as stored.
		/// </summary>
		public void ToBuffer(StringBuilder b, AthenaCell cell)
		{
			b.AppendLine("<UDO>");
			b.AppendLine("<Code>" + _code + "</Code>");
			b.AppendLine("<Description>" + _description + "</Description>");
			b.AppendLine("<ScriptBuffer>" + InsertEmbeddedReferenceValues(cell) + "</ScriptBuffer>");
			b.AppendLine("<DataType>" + AthenaAgoraQueryConvertor.ToDataTypeName(_dataType) + "</DataType>");
			b.AppendLine("</UDO>");
		}

		private string InsertEmbeddedReferenceValues(AthenaCell cell)
		{
			if (_embeddedReferences.Count == 0)
				return _formula;

			string formula = _formula;
			
			// The marker text searched for must match the canonical form that
			// ExtractEmbeddedReferences wrote back into _formula. Replace swaps every occurrence,
			// so "{=B3}" anywhere in the script becomes the ToString of B3's value on cell.Sheet.
			for(int index = 0; index < _embeddedReferences.Count; index++)
				formula = formula.Replace("{=" + _embeddedReferences[index] + "}",AthenaFunctions.ToCell(_embeddedReferences[index],cell.Sheet).GetValue().ToString());

			return formula;
		}
		
		/// <summary>
		/// Reads the fields in the order Save writes them: four strings, a 16-bit data type, an
		/// Int32 count, then that many reference strings. A change to either method must be
		/// mirrored in the other, or stored settings will be misread.
		/// </summary>
		public void Load(BinaryReader br)
		{
			_code = br.ReadString();
			_formula = br.ReadString();
			_description = br.ReadString();
			_defaultValue = br.ReadString();
			_dataType = (csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE) br.ReadInt16();

			int count = br.ReadInt32();

			// Clearing first keeps a reused instance from keeping references from an earlier load.
			_embeddedReferences.Clear();
			
			for (int index = 0; index < count; index++)
				_embeddedReferences.Add(br.ReadString());
		}

		public void Save(BinaryWriter bw)
		{
			bw.Write(_code);
			bw.Write(_formula);
			bw.Write(_description);
			bw.Write(_defaultValue);
			bw.Write((short) _dataType);
			bw.Write(_embeddedReferences.Count);

			for(int index = 0; index < _embeddedReferences.Count; index++)
				bw.Write(_embeddedReferences[index]);
		}

		/// <summary>
		/// Scans _formula for "{=...}" markers and rewrites each valid one into canonical A1 form
		/// with no absolute markers. Each rewritten reference is added to the list.
		/// </summary>
		public void ExtractEmbeddedReferences()
		{
			_embeddedReferences.Clear();

			// "{Sm}" is turned into ":" before scanning, so the marker text sees a colon there.
			_formula = _formula.Replace("{Sm}",":");

			int start = _formula.IndexOf("{=");

			while (start != -1)
			{
				int end = _formula.IndexOf('}',start + 2);

				// An unterminated marker ends the scan, and references found up to that point stay
				// recorded.
				if (end == -1)
					return;

				string reference = _formula.Substring(start+2,end - start - 2);

				int excl = reference.IndexOf('!');
				int sheetIndex;
				int row;
				int col;
				int colIsAbsolute;
				int rowIsAbsolute;
				string sheetName = "";

				// With no "!", the whole text is the cell reference. If it resolves to zero-based
				// row 2, column 1, it is rewritten as "B3" through the +1 conversions.
				if (excl == -1)
				{
					if (ExcelFunctions.TryResolveCellReference(reference,out row,out col,out colIsAbsolute, out rowIsAbsolute))
						reference = ExcelFunctions.ResolveColumnName(col + 1) + (row + 1);
					else
						reference = "";
				}
				else
				{
					// The sheet name is kept verbatim, and only the part after "!" is normalised.
					sheetName = reference.Substring(0,excl);
					reference = reference.Substring(excl + 1);

					if (ExcelFunctions.TryResolveCellReference(reference,out row,out col,out colIsAbsolute, out rowIsAbsolute))
						reference = sheetName + "!" + ExcelFunctions.ResolveColumnName(col + 1) + (row + 1);
					else
						reference = "";
				}


				// A marker that fails to resolve is neither recorded nor rewritten, so it stays in
				// the formula as written.
				if (reference.Length > 0)
				{
					_embeddedReferences.Add(reference);
					// Splicing the canonical text back in keeps the formula in step with what
					// InsertEmbeddedReferenceValues searches for.
					_formula = _formula.Substring(0,start) + "{=" + reference + "}" + _formula.Substring(end+1);


				}
				
				// The rewritten marker still begins at start, so searching from start + 1 moves on
				// to the next marker.
				start = _formula.IndexOf("{=",start + 1);
			}
		}

		/// <summary>
		/// Returns the live list, so changes made by callers affect what is saved and substituted.
		/// </summary>
		public List<string> EmbeddedReferences
		{
			get
			{
				return _embeddedReferences;
			}
		}

		public csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE DataType
		{
			get
			{
				return _dataType;
			}
			set
			{
				_dataType = value;
			}
		}

		public string DefaultValue
		{
			get
			{
				return _defaultValue;
			}
			set
			{
				_defaultValue = value;
			}
		}

		public string Formula
		{
			get
			{
				return _formula;
			}
			set
			{
				_formula = value;
			}
		}

		public string Code
		{
			get
			{
				return _code;
			}
			set
			{
				_code = value;
			}
		}

		public string Description
		{
			get
			{
				return _description;
			}
			set
			{
				_description = value;
			}
		}
	}
}

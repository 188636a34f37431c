/*
 * Per-cell settings for an SQS report, kept on the cell as binary data under the "SQSR" key. They
 * hold the size of the block last written, style option flags, the chosen report style, and the
 * UDOs keyed by code. ToBytes and FromBytes must agree on field order, and each UDO's own Save and
 * Load output is nested inside that stream.
 */
using System;
using System.Collections.Generic;
using System.IO;

using Agora.Athena.Datasources;

namespace Agora.Athena.Functions.SQS
{
	public class AthenaFunctionSQSReportSettings : AthenaBinaryStorageObject
	{
		private const string StorageKey = "SQSR";
		private AthenaSQSReportStyleOptions _styleOptions;
		private int _rowCount = 0;
		private int _columnCount = 0;
		private AthenaSQSReportStyles _reportStyle = AthenaSQSReportStyles.None;
		private Dictionary<string,AthenaFormulaSQSUDO> _udos = new Dictionary<string,AthenaFormulaSQSUDO>(); 

		public AthenaFunctionSQSReportSettings()
		{
		}

		/// <summary>
		/// Returns true when any bit of style is set in the options, so a mask of several flags
		/// matches if it shares even one.
		/// </summary>
		public bool ApplyStyle(AthenaSQSReportStyleOptions style)
		{
			return ((_styleOptions & style) > 0);
		}

		public AthenaSQSReportStyleOptions StyleOptions
		{
			get
			{
				return _styleOptions;
			}
			set
			{
				_styleOptions = value;
			}
		}

		public AthenaSQSReportStyles ReportStyle
		{
			get { return _reportStyle; }
			set { _reportStyle = value; }
		}

		public int RowCount
		{
			get
			{
				return _rowCount;
			}
			set
			{
				_rowCount = value;
			}
		}

		public int ColumnCount
		{
			get
			{
				return _columnCount;
			}
			set
			{
				_columnCount = value;
			}
		}
		
		public Dictionary<string,AthenaFormulaSQSUDO> UDOs
		{
			get
			{
				return _udos;
			}
		}

		#region AthenaBinaryStorageObject Members

		/// <summary>
		/// The layout is row count and column count (Int32 each), then style options and report
		/// style (Int16 each), then the UDO count, then each UDO's Save output in dictionary order.
		/// </summary>
		public byte[] ToBytes()
		{
			MemoryStream ms = new MemoryStream();
			BinaryWriter bw = new BinaryWriter(ms);

			bw.Write(_rowCount);
			bw.Write(_columnCount);
			bw.Write((short) _styleOptions);
			bw.Write((short) _reportStyle);
			bw.Write(_udos.Count);

			Dictionary<string,AthenaFormulaSQSUDO>.Enumerator udoEnumerator = _udos.GetEnumerator();

			while (udoEnumerator.MoveNext())
				udoEnumerator.Current.Value.Save(bw);

			return ms.ToArray();
		}

		public void FromBytes(byte[] data)
		{
			BinaryReader br = new BinaryReader(new MemoryStream(data));

			_rowCount = br.ReadInt32();
			_columnCount = br.ReadInt32();
			_styleOptions = (AthenaSQSReportStyleOptions) br.ReadInt16();
			_reportStyle = (AthenaSQSReportStyles) br.ReadInt16();

			int count = br.ReadInt32();

			// Clearing first makes a load replace, not merge. UDOs are re-keyed by their loaded
			// Code, so two stored with the same code would make Add throw.
			_udos.Clear();

			for (int index = 0; index < count; index++)
			{
				AthenaFormulaSQSUDO udo = new AthenaFormulaSQSUDO();

				udo.Load(br);

				_udos.Add(udo.Code,udo);
			}
			
			// Closing the reader also closes the memory stream it wraps.
			br.Close();
		}

		public string Key
		{
			get
			{
				return StorageKey;
			}
		}

		#endregion
	}
}

/*
 * Nested types of the executive document: a header struct that fills itself from a binary stream,
 * serializable drill path records that can be stored as a list, and enums for tree node kinds,
 * image list positions, sheet media and header/footer layout. Two of the enums use power-of-two
 * values so they can be combined as bit masks. The others are plain codes.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using TXTextControl;
using Xceed.FileSystem;
using Xceed.Zip;

namespace Agora.ReportDesk.Documents.Executive
{
	public partial class ReportDeskExecutiveDocument : ReportDeskBaseDocument, ReportDeskSettingsHandler
	{
		#region Nested Types

		private partial struct AtomFileHeaderStructure
		{
			/// <summary>
			/// Fields are read in a fixed order: length, ASCII code, single-precision version,
			/// 16-bit category, 32-bit count, then a 16-bit end flag. The stream must have been
			/// written in exactly this order. BinaryReader reads each value little-endian and
			/// advances past it.
			/// </summary>
			public void readFromBinaryReader(System.IO.BinaryReader br)
			{
				int length = br.ReadUInt16();
				// 65535 marks a long code. The true length follows as a 32-bit int, so bytes FF FF
				// then 70000 give a 70000-byte code.
				if ((length == 65535)) {
					length = br.ReadInt32();
				}
				this.Code = System.Text.Encoding.ASCII.GetString(br.ReadBytes(length));
				this.Version = br.ReadSingle();
				this.Category = br.ReadInt16();
				this.Count = br.ReadInt32();
				// Any nonzero value counts as true.
				this.EOF = (br.ReadInt16() != 0);
			}
		}

		/// <summary>
		/// The data that is placed in the treeview if there is an archive to have an edited drill path
		/// </summary>
		/// <remarks>Store The Name of the edited DrillPath and its Orrigonal Macro ID</remarks>
		[Serializable()]
		public class ExecDrillPathInfo
		{
			public string Name;
			public string MacroID;
		}

		[Serializable()]
		public class ExecDrillPathStorage
		{
			/// <summary>
			/// The list starts empty, not null, so a new storage object can be added to at once.
			/// </summary>
			public List<ExecDrillPathInfo> DrillPaths = new List<ExecDrillPathInfo>();
		}

		private enum ExecSubNodeType
		{
			WorkbookFile,
			Archives,
			Archive,
			Current,
			Sheet,
			Worksheet,
			Document,
			Cube,
			Chart,
			NamedRanges,
			NamedRange
		}


		private enum ImageIndex
		{
			WorkbookOpen,
			WorkbookClosed,
			PrimarySheet,
			Drilldown,
			BreakoutHeader,
			BreakoutSheet,
			Expand,
			Transactions,
			Filter,
			Chart,
			Document,
			Cube,
			Worksheet,
			NamedRange,
			Archives,
			NamedRanges
		}

		private enum VisionExecSheetMedia
		{
			/// <summary>
			/// Sequential codes that name the one media a sheet shows, with 0 for none.
			/// </summary>
			None = 0,
			Worksheet = 1,
			Document = 2,
			Chart = 3,
			Cube = 4
		}

		/// <summary>
		/// Each value is its own bit, so flags combine, for example Document | Chart = 6.
		/// </summary>
		private enum VisionExecSheetPrintedBitMasks
		{
			Workbook = 1,
			Document = 2,
			Chart = 4,
			Cube = 8
		}

		private enum VisionExecSheetVisibleBitMasks
		{
			Workbook = 1,
			Document = 2,
			Chart = 4,
			Cube = 8
		}

		private enum VisionHeaderFooterLocations
		{
			/// <summary>
			/// Numbering starts at 1, so the six slots run from 1 to 6.
			/// </summary>
			HeaderLeft = 1,
			HeaderCenter,
			HeaderRight,
			FooterLeft,
			FooterCenter,
			FooterRight
		}

		private enum VisionHorizontalAlignments
		{
			Left = 0,
			Center = 1,
			Right = 2
		}

		private enum VisionVerticalAlignments
		{
			Top = 0,
			Center = 1,
			Bottom = 2
		}
		
		#endregion // Nested Types

	}
}

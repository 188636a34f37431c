/*
 * Decodes a chart axis tick record from the raw bytes of a BIFF record into typed fields and
 * exposes them as read-only properties. All parsing happens in the constructor, which reads fixed
 * byte offsets. The tick types, position and background mode are single bytes, the colour is at
 * offset 4 and a flag word is at offset 24. The colour index and text rotation are read only for
 * BIFF8. RecordInformation formats every decoded field as indented text lines.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Drawing;

using Agora.Common.XLSharp.XLCharting.Formats;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
	/// <summary>
	/// Summary description for ChartTickRecord.
	/// </summary>
	internal class ChartTickRecord: BiffBaseRecord
	{
		private XLChartTickTypes _majorTickType = 0;
		private XLChartTickTypes _minorTickType = 0;
		private XLChartTickPositions _tickPosition = 0;
		/// <summary>
		/// The colour index and text rotation keep these zero defaults unless the constructor is
		/// told the data is BIFF8.
		/// </summary>
		private int _colourIndex = 0;
		private bool _isAutoColour = false;
		private bool _isAutoMode = false;
		private int _textRotation = 0;
		private bool _isAutoRotation = false;
		private XLChartTickBackgroundModes _backgroundMode = XLChartTickBackgroundModes.Transparent;
		private Color _colour = Color.Empty;

		/// <summary>
		/// Masks for the flag word at offset 24, each tested with a bitwise AND; for example, flags
		/// 0x0021 set auto colour and auto rotation but leave auto mode false.
		/// </summary>
		private enum Flags
		{
			AutoColour = 0x01,
			AutoMode = 0x02,
			Rotation = 0x1C,
			AutoRotation = 0x20
		}

		public ChartTickRecord(BiffRecord record, bool isBiff8)
			: base(record)
		{
			//Get the tick types
			this._majorTickType = (XLChartTickTypes)record.Data[0];
			this._minorTickType = (XLChartTickTypes)record.Data[1];
			//Get the tick position
			this._tickPosition = (XLChartTickPositions)record.Data[2];
			this._backgroundMode = (XLChartTickBackgroundModes)record.Data[3];
			// The stored integer becomes a Color first. The next line swaps its red and blue
			// bytes, and the three-argument FromArgb there forces alpha to 255. An integer of
			// 0x000000FF first gives blue with alpha 0, then opaque red.
			this._colour = Color.FromArgb(IntegerHelper.getInt4(Record.Data, 4));
			this._colour = Color.FromArgb(this._colour.B, this._colour.G, this._colour.R);
			//Get the flags
			int flags = IntegerHelper.getInt2(Record.Data, 24);
			this._isAutoColour = ((flags & (int)Flags.AutoColour) != 0);
			this._isAutoMode = ((flags & (int)Flags.AutoMode) != 0);
			this._isAutoRotation = ((flags & (int)Flags.AutoRotation) != 0);
			// For older formats the data need not extend past the flag word, and both values stay
			// 0.
			if(isBiff8)
			{
				this._colourIndex = IntegerHelper.getInt2(Record.Data, 26);
				this._textRotation = IntegerHelper.getInt2(Record.Data, 28);
			}
		}

		public XLChartTickTypes MajorTickType { get { return this._majorTickType; } }
		public XLChartTickTypes MinorTickType { get { return this._minorTickType; } }
		public XLChartTickPositions TickPosition { get { return this._tickPosition; } }
		public XLChartTickBackgroundModes BackgroundMode { get { return this._backgroundMode; } }
		public Color Colour { get { return this._colour; } }
		public bool IsAutoColour { get { return this._isAutoColour; } }
		public bool IsAutoMode { get { return this._isAutoMode; } }
		public bool IsAutoRotation { get { return this._isAutoRotation; } }
		public int TextRotation { get { return this._textRotation; } }
		public int ColourIndex { get { return this._colourIndex; } }

		/// <summary>
		/// Returns a title line followed by one two-space-indented line per field; the colour line
		/// uses Color.ToString.
		/// </summary>
		public override string RecordInformation
		{
			get
			{
				StringBuilder sb = new StringBuilder();
				sb.AppendLine("Chart Tick Record");
				sb.AppendLine("  Major Tick Type = " + this._majorTickType.ToString());
				sb.AppendLine("  Minor Tick Type = " + this._minorTickType.ToString());
				sb.AppendLine("  Tick Position = " + this._tickPosition.ToString());
				sb.AppendLine("  Colour = " + this._colour.ToString());
				sb.AppendLine("  Background Mode = " + this._backgroundMode.ToString());
				sb.AppendLine("  Is Auto Colour = " + this._isAutoColour.ToString());
				sb.AppendLine("  Is Auto Mode = " + this._isAutoMode.ToString());
				sb.AppendLine("  Is Auto Rotation = " + this._isAutoRotation.ToString());
				sb.AppendLine("  Text Rotation = " + this._textRotation.ToString());
				sb.AppendLine("  Colour Index = " + this._colourIndex.ToString());

				return sb.ToString();
			}
		}
	}
}

/*
 * Decodes a chart value-axis range record: five doubles for the minimum, maximum, major and minor
 * increments and crossing point, then a flag word. Its bits mark which of those values are
 * automatic and whether the axis is logarithmic, reversed or crosses at the maximum. All parsing
 * happens in the constructor. The properties only return stored fields, and RecordInformation
 * prints them as text.
 */
using System;
using System.Text;
using System.Windows.Forms;

using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
	/// <summary>
	/// Summary description for ChartValueRangeRecord.
	/// </summary>
	internal class ChartValueRangeRecord: BiffBaseRecord
	{
		private double _min = 0.0;
		private double _max = 0.0;
		private double _majorInc = 0.0;
		private double _minorInc = 0.0;
		private double _cross = 0.0;
		private bool _isAutoMin = false;
		private bool _isAutoMax = false;
		private bool _isAutoMajor = false;
		private bool _isAutoMinor = false;
		private bool _isAutoCross = false;
		private bool _isLogScale = false;
		private bool _isReverse = false;
		private bool _isMaxCross = false;

		/// <summary>
		/// One bit per option in the word at offset 40; for example, 0x0023 sets auto min, auto max
		/// and log scale and clears the other five.
		/// </summary>
		private enum Flags
		{
			AutoMin = 0x0001,
			AutoMax = 0x0002,
			AutoMajor = 0x0004,
			AutoMinor = 0x0008,
			AutoCross = 0x0010,
			LogScale = 0x0020,
			Reverse = 0x0040,
			MaxCross = 0x0080
		}

		public ChartValueRangeRecord(BiffRecord record)
			: base(record)
		{
			// The doubles follow in 8-byte steps, ending with the crossing value at 32, so Data
			// must reach past offset 40 to also hold the flag word.
			this._min = DoubleHelper.GetDouble(Record.Data);
			this._max = DoubleHelper.GetDouble(Record.Data, 8);
			this._majorInc = DoubleHelper.GetDouble(Record.Data, 16);
			this._minorInc = DoubleHelper.GetDouble(Record.Data, 24);
			this._cross = DoubleHelper.GetDouble(Record.Data, 32);
			// Each flag is tested on its own against the same word, so the order of these
			// assignments does not change the result.
			int val = IntegerHelper.getInt2(Record.Data, 40);
			this._isAutoCross = ((val & (int)Flags.AutoCross) != 0);
			this._isAutoMajor = ((val & (int)Flags.AutoMajor) != 0);
			this._isAutoMax = ((val & (int)Flags.AutoMax) != 0);
			this._isAutoMin = ((val & (int)Flags.AutoMin) != 0);
			this._isAutoMinor = ((val & (int)Flags.AutoMinor) != 0);
			this._isLogScale = ((val & (int)Flags.LogScale) != 0);
			this._isMaxCross = ((val & (int)Flags.MaxCross) != 0);
			this._isReverse = ((val & (int)Flags.Reverse) != 0);
		}

		public double Max { get { return this._max; } }
		public double Min { get { return this._min; } }
		public double MajorInc { get { return this._majorInc; } }
		public double MinorInc { get { return this._minorInc; } }
		public double Cross { get { return this._cross; } }
		public bool IsAutoCross { get { return this._isAutoCross; } }
		public bool IsAutoMajor { get { return this._isAutoMajor; } }
		public bool IsAutoMax { get { return this._isAutoMax; } }
		public bool IsAutoMin { get { return this._isAutoMin; } }
		public bool IsAutoMinor { get { return this._isAutoMinor; } }
		public bool IsLogScale { get { return this._isLogScale; } }
		public bool IsMaxCross { get { return this._isMaxCross; } }
		public bool IsReverse { get { return this._isReverse; } }

		/// <summary>
		/// Lists max before min, then the increments, the cross value and every flag, one indented
		/// line each; the doubles are formatted with the current culture's default ToString.
		/// </summary>
		public override string RecordInformation
		{
			get
			{
				StringBuilder sb = new StringBuilder();
				sb.AppendLine("Chart Value Range Record");
				sb.AppendLine("  Max = " + this._max.ToString());
				sb.AppendLine("  Min = " + this._min.ToString());
				sb.AppendLine("  Major Inc = " + this._majorInc.ToString());
				sb.AppendLine("  Minor Inc = " + this._minorInc.ToString());
				sb.AppendLine("  Cross = " + this._cross.ToString());
				sb.AppendLine("  Is Auto Cross = " + this._isAutoCross.ToString());
				sb.AppendLine("  Is Auto Major = " + this._isAutoMajor.ToString());
				sb.AppendLine("  Is Auto Max = " + this._isAutoMax.ToString());
				sb.AppendLine("  Is Auto Min = " + this._isAutoMin.ToString());
				sb.AppendLine("  Is Auto Minor = " + this._isAutoMinor.ToString());
				sb.AppendLine("  Is Log Scale = " + this._isLogScale.ToString());
				sb.AppendLine("  Is Max Cross = " + this._isMaxCross.ToString());
				sb.AppendLine("  Is Reverse = " + this._isReverse.ToString());

				return sb.ToString();
			}
		}
	}
}

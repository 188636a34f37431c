using System.Windows.Forms;

namespace Agora.ReportDesk.Common
{
	/// <summary>
	/// This hold all the default settings to be used by report designers.
	/// </summary>
	public class ReportDeskDefaultSettings
	{
		public const int DefaultRowsPageBreakValue=200;
		public const int DefaultColumnsPageBreakValue=20;

		private int _defaultRowsUntilPageBreak = ReportDeskDefaultSettings.DefaultRowsPageBreakValue;
		private int _defaultColumnsUntilPageBreak = ReportDeskDefaultSettings.DefaultColumnsPageBreakValue;
		
		/// <summary>
		/// Non Default implementation of the <see cref="ReportDeskDefaultSettings"/> class.
		/// </summary>
		public ReportDeskDefaultSettings(int defRows, int defCols)
		{
			_defaultRowsUntilPageBreak = defRows;
			_defaultColumnsUntilPageBreak = defCols;
		}

		public int DefaultRowsUntilPageBreak
		{
			get{return _defaultRowsUntilPageBreak;}
		}

		public int DefaultColumnsUntilPageBreak
		{
			get{return _defaultColumnsUntilPageBreak;}
		}
	}
}

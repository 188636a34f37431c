using System;

namespace Agora.ReportDesk.Documents.Executive.Publishing
{
	/// <summary>
	/// One output of a drill profile read from a workbook's scripts: the drill code path, its
	/// position, the kind of extract and the sort order.
	/// </summary>
	public class ExecutiveDrillProfileOutput
	{
		public string CodePath;
		public Int16 Index;
		public int ExtractType;
		public Int16 SortOrder;
	}
}

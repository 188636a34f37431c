/*
 * Holds the start and end index of one page along rows or columns, fixed at construction.
 */
namespace Agora.Common.Excel
{
	public class ExcelToHTMLPageBounds
	{
		private int _start;
		private int _end;

		public ExcelToHTMLPageBounds(int start, int end)
		{
			_start = start;
			_end = end;
		}

		public int Start
		{
			get { return _start;}
		}

		public int End
		{
			get { return _end;}
		}
	}
}

// Stand-in for LsSpreadToHTML, the maker's COM converter that turns FarPoint Spread 6 (.ss6) sheets
// of Vision Executive workbooks into HTML pages; it can't be had, and no served package reads the
// Spread format. This plain stand-in loads no sheet: loadSpreadFile fails with ErrorMessage saying
// so, and the other members answer as for an empty sheet.
namespace LsSpreadToHTML
{
	public class LsSpr2HTMLClass
	{
		private string _errorMessage = "";

		public string ErrorMessage
		{
			get { return _errorMessage; }
		}

		public bool loadSpreadFile(string filename)
		{
			_errorMessage = "Spread 6.0 sheets can't be read here (" + System.IO.Path.GetFileName(filename) + ")";
			return false;
		}

		public bool extractNamedRanges() { return false; }
		public short getNamedRangeCount() { return 0; }
		public string getNamedRangeAt(short index) { return ""; }

		public void setNodeID(string nodeID) { }
		public void setActualNodeIDs(string nodeID, string parentID) { }
		public void setPublishMetaData(bool publish) { }
		public void setTempDir(string folder) { }
		public void setHAlignment(short alignment) { }
		public void setVAlignment(short alignment) { }
		public void setRowPageBreak(int rows) { }
		public void setColumnPageBreak(int columns) { }
		public void setShowHeaders(bool columnHeaders, bool rowHeaders) { }

		public void buildPageBreaksForEntireSheet() { }
		public void buildPageBreaksForNamedRange(string name) { }
		public int getRowPageCount() { return 0; }
		public int getColumnPageCount() { return 0; }
		public int getPageRowStart(int page) { return 0; }
		public int getPageRowEnd(int page) { return 0; }
		public int getPageColumnStart(int page) { return 0; }
		public int getPageColumnEnd(int page) { return 0; }
		public int getRowEnd() { return 0; }
		public int getColumnEnd() { return 0; }

		public bool convertSpreadToHTML() { return false; }
		public bool convertSpreadPageToHTML(int row, int column) { return false; }
		public bool convertSpreadNamedRangeToHTML(string name) { return false; }
		public string getResultHTMLBuffer() { return ""; }
		public string getPublishedMetaData() { return ""; }
		public short getImageCount() { return 0; }
		public string getImageFilename(short index) { return ""; }

		public void CleanUp() { }
	}
}

using System;
using System.Collections;

namespace Agora.ReportDesk.Documents.Executive
{
	public class VisionExecutiveWorkbook
	{
		private double _version;
		private String _bookID = "";
		private String _title = "";
		private String _description = "";
		private String _comments = "";
		private String _createdBy = "";
		private String _modifiedBy = "";
		private DateTime _createdDate = DateTime.Now;
		private DateTime _modifiedDate = DateTime.Now;
		private ArrayList _archives = new ArrayList();
		private ArrayList _primarySheets = new ArrayList();

		public VisionExecutiveWorkbook(String bookID, String title)
		{
			this._title = title;
			this._bookID = bookID;
		}

		public VisionExecutiveWorkbook()
		{
		}

		public DateTime ModifiedDate
		{
			get { return this._modifiedDate; }
			set { this._modifiedDate = value; }
		}

		public DateTime CreatedDate
		{
			get { return this._createdDate; }
			set { this._createdDate = value; }
		}

		public String ModifiedBy
		{
			get { return this._modifiedBy; }
			set { this._modifiedBy = value; }
		}

		public String CreatedBy
		{
			get { return this._createdBy; }
			set { this._createdBy = value; }
		}

		public String Comments
		{
			get { return this._comments; }
			set { this._comments = value; }
		}

		public String Description
		{
			get { return this._description; }
			set { this._description = value; }
		}

		public Double Version
		{
			get { return this._version; }
			set { this._version = value; }
		}

		/// <summary>
		/// Find the archive index with the specified book ID
		/// </summary>
		/// <param name="bookID">the bookID</param>
		/// <returns>The index of the archive</returns>
		/// <remarks>-1 if not found</remarks>
		public Int32 findArchive(String bookID)
		{
			for (Int32 i = 0; i < this._archives.Count; i++) {
				if (this.getArchiveAt(i).BookID.Equals(bookID)) {
					return i;
				}
			}

			return -1;
		}


		/// <summary>
		/// Find the sheet id among the primary sheets of this workbook
		/// </summary>
		/// <param name="sheetID">the sheetID</param>
		/// <returns>The index of the primary sheet</returns>
		/// <remarks>-1 if not found</remarks>
		public Int32 findPrimarySheet(String sheetID)
		{
			for (Int32 index = 0; index < this.Count; index++) {
				if (this[index].SheetID.Equals(sheetID)) {
					return index;
				}
			}

			return -1;
		}


		/// <summary>
		/// Find the sheet id among the primary sheets and their descendants
		/// </summary>
		/// <param name="sheetID">the sheetID</param>
		/// <returns>The sheet found</returns>
		/// <remarks>null if not found</remarks>
		public VisionExecutiveWorksheet findSheet(String sheetID)
		{
			var index = this.findPrimarySheet(sheetID);
			if (index == -1) {
				VisionExecutiveWorksheet childSheet = null;
				for (Int32 i = 0; i < this.Count; i++) {
					childSheet = this[i].findSheet(sheetID);
					if (childSheet != null) return childSheet;
				}
			} else {
				return this[index];
			}
			return null;
		}

		/// <summary>
		/// Gets how many primary sheets are in this workbook
		/// </summary>
		public Int32 Count
		{
			get { return this._primarySheets.Count; }
		}

		/// <summary>
		/// Get the primary sheet object at the index provided
		/// </summary>
		/// <param name="index">Index of the object to get</param>
		public VisionExecutiveWorksheet this[Int32 index]
		{
			get { return (VisionExecutiveWorksheet)this._primarySheets[index]; }
		}

		/// <summary>
		/// Add a primary sheet object to the colleciton
		/// </summary>
		/// <param name="primarySheet">The primary sheet object to add</param>
		public void addPrimarySheet(VisionExecutiveWorksheet primarySheet)
		{
			this._primarySheets.Add(primarySheet);
		}

		/// <summary>
		/// How many archive books are in this object
		/// </summary>
		public Int32 ArchiveCount
		{
			get { return this._archives.Count; }
		}

		/// <summary>
		/// Gets the archive object at the given index
		/// </summary>
		/// <param name="index">the arhcive index</param>
		/// <returns>the archive book object</returns>
		/// <remarks>Check count before usage</remarks>
		public VisionExecutiveWorkbook getArchiveAt(Int32 index)
		{
			return (VisionExecutiveWorkbook)this._archives[index];
		}


		/// <summary>
		/// Adds an archive book object to the collection
		/// </summary>
		/// <param name="archive">The archive book object to add</param>
		public void addArchive(VisionExecutiveWorkbook archive)
		{
			this._archives.Add(archive);
		}


		public String BookID
		{
			get { return this._bookID; }
		}

		public String Title
		{
			get { return this._title; }
		}
	}

	/// <summary>
	/// The numeric values are not in sequence, e.g. BreakoutHeader 100 and BreakoutSheet 50. Code
	/// or files that store the number depend on these exact values, so they must not be renumbered.
	/// </summary>
	public enum VisionExecutiveSheetCategory
	{
		PrimarySheet = 1,
		Drilldown = 10,
		BreakoutHeader = 100,
		BreakoutSheet = 50,
		Expand = 30,
		Filter = 40,
		Transactions = 20,
		Cube = 200
	}
}

using System;
using System.Collections;

namespace Agora.ReportDesk.Documents.Executive
{
	public class VisionExecutiveWorksheet
	{
		#region Private Variables
		private VisionExecutiveSheetCategory _category;
		private VisionExecutiveWorksheet _parentSheet;
		private bool _publishWorksheet;
		private bool _publishDocument;
		private bool _publishCube;

		private String _sheetID = "";
		private String _title = "";
		private String _cubeQueryBuffer = "";

		private ArrayList _children = new ArrayList();
		private ArrayList _namedRanges = new ArrayList();

		private String _workingDirectory = "";
		/// <summary>
		/// Four slots each. Index 0..3 only, otherwise the getters and setters throw
		/// IndexOutOfRangeException.
		/// </summary>
		private Int32[] _headerHeight = new Int32[4];
		private Int32[] _footerHeight = new Int32[4];
		private bool _defaultSecurityMaskValid;
		/// <summary>
		/// Holds nine entries by default. The setter replaces the array reference without checking
		/// its length.
		/// </summary>
		private Int32[] _defaultSecurityMask = new Int32[9];
		#endregion Private Variables

		#region Constructors
		public VisionExecutiveWorksheet(VisionExecutiveSheetCategory category, String sheetID, String title, VisionExecutiveWorksheet parentSheet)
		{
			this._category = category;
			this._sheetID = sheetID;
			this._title = title;
			this._parentSheet = parentSheet;
		}

		public VisionExecutiveWorksheet(VisionExecutiveSheetCategory category, String sheetID, String title)
		{
			this._category = category;
			this._sheetID = sheetID;
			this._title = title;
		}
		#endregion Constructors

		#region Executive Prining Functions

		/// <summary>
		/// Get the number of media type tabs that are visible for a sheet excluding named ranges
		/// </summary>
		/// <returns></returns>
		public Int32 getPublishedTabCountExcludingNamedRanges()
		{
			Int32 tabs = 0;
			tabs += (this._publishWorksheet) ? 1 : 0;
			tabs += (this._publishDocument) ? 1 : 0;
			tabs += (this._publishCube) ? 1 : 0;
			return tabs;
		}

		/// <summary>
		/// Named ranges count as tabs only when the worksheet is published. A published worksheet
		/// with 3 named ranges plus a document gives 1+1+3 = 5.
		/// </summary>
		public Int32 getPublishedTabCount()
		{
			Int32 tabs = 0;
			tabs += (this._publishWorksheet) ? 1 : 0;
			tabs += (this._publishDocument) ? 1 : 0;
			tabs += (this._publishCube) ? 1 : 0;
			tabs += (this._publishWorksheet) ? this._namedRanges.Count : 0;
			return tabs;
		}

		#endregion

		#region VisionExecutiveWorksheet Collection Methods

		/// <summary>
		/// Find the sheet id in this collection
		/// </summary>
		/// <param name="sheetID">the sheetID</param>
		/// <returns>The index of the child sheet</returns>
		/// <remarks>-1 if not found</remarks>
		public Int32 find(String sheetID)
		{
			for (Int32 index = 0; index < this.Count; index++) {
				if (this[index].SheetID.Equals(sheetID)) {
					return index;
				}
			}

			return -1;
		}

		/// <summary>
		/// Find the sheet id in the root of of decendants specified
		/// </summary>
		/// <param name="sheetID">the sheetID</param>
		/// <returns>The sheet found</returns>
		/// <remarks>null if not found</remarks>
		public VisionExecutiveWorksheet findSheet(String sheetID)
		{
			VisionExecutiveWorksheet childSheet = null;

			var index = this.find(sheetID);
			if (index == -1) {
				// search the children
				for (Int32 i = 0; i < this.Count; i++) {
					childSheet = this[i].findSheet(sheetID);
					if (childSheet != null) {
						return childSheet;
					}
				}
			} else {
				childSheet = this[index];
			}
			return childSheet;
		}

		/// <summary>
		/// Get the number of decendents below this sheet
		/// </summary>
		public Int32 getTotalChildrenBelow()
		{
			Int32 count = this.Count;
			for (Int32 i = 0; i < this.Count; i++) {
				count += this[i].getTotalChildrenBelow();
			}
			return count;
		}
		#endregion

		#region File Handling Methods
		/// <summary>
		/// Builds the file name as WorkingDirectory + "X" + the sheet ID with dots replaced by
		/// underscores. Sheet "1.2" with media 2 and location 4 gives "X1_2_HF2_4R.txw". The
		/// working directory is joined as-is, so it needs its own trailing separator.
		/// </summary>
		public String getSheetHeaderFooterFilename(Int32 media, Int32 location)
		{
			return this._workingDirectory + "X" + this._sheetID.Replace(".", "_") + "_HF" + media + "_" + location + "R.txw";
		}

		/// <summary>
		/// Same naming scheme as the header/footer file, with a .ss6 extension, e.g. "X1_2.ss6".
		/// </summary>
		public String getSheetSpreadFilename()
		{
			return this._workingDirectory + "X" + this._sheetID.Replace(".", "_") + ".ss6";
		}

		public String getCubeDataFilename()
		{
			return this._workingDirectory + "X" + this._sheetID.Replace(".", "_") + ".lcb";
		}

		/// <summary>
		/// Shares its base name with getCubeDataFilename and differs only in the extension, .lcb2
		/// instead of .lcb.
		/// </summary>
		public String getCubeStateFilename()
		{
			return this._workingDirectory + "X" + this._sheetID.Replace(".", "_") + ".lcb2";
		}

		public String getSheetTXFilename()
		{
			return this._workingDirectory + "X" + this._sheetID.Replace(".", "_") + ".txw";
		}
		#endregion

		#region Header/Footer Height

		public void setHeaderHeight(Int32 index, Int32 value)
		{
			this._headerHeight[index] = value;
		}

		public Int32 getHeaderHeight(Int32 index)
		{
			return this._headerHeight[index];
		}

		public void setFooterHeight(Int32 index, Int32 value)
		{
			this._footerHeight[index] = value;
		}

		public Int32 getFooterHeight(Int32 index)
		{
			return this._footerHeight[index];
		}
		#endregion

		public String WorkingDirectory
		{
			get { return this._workingDirectory; }
			set { this._workingDirectory = value; }
		}


		/// <summary>
		/// The number of child sheets directly below this sheet
		/// </summary>
		/// <remarks>Keep in mind that this is a primary index, use the find method to search deeper</remarks>
		public Int32 Count
		{
			get { return this._children.Count; }
		}

		/// <summary>
		/// Gets the child object at the index provided
		/// </summary>
		/// <param name="index">Index of the object to get</param>
		public VisionExecutiveWorksheet this[Int32 index]
		{
			get { return (VisionExecutiveWorksheet)this._children[index]; }
		}

		/// <summary>
		/// Adds a child object to the collection
		/// </summary>
		/// <param name="child">The child object to add</param>
		public void addChild(VisionExecutiveWorksheet child)
		{
			this._children.Add(child);
		}

		public void addNamedRange(String namedRange)
		{
			this._namedRanges.Add(namedRange);
		}

		public Int32 getNamedRangeCount()
		{
			return this._namedRanges.Count;
		}

		public String getNamedRangeAt(Int32 index)
		{
			return (String)this._namedRanges[index];
		}

		public Int32[] DefaultSecurityView
		{
			get { return this._defaultSecurityMask; }
			// Assigning any value, including null, marks the mask as valid. The flag is never
			// cleared once set.
			set
			{
				this._defaultSecurityMaskValid = true;
				this._defaultSecurityMask = value;
			}
		}

		public bool DefaultSecurityMaskValid
		{
			get { return this._defaultSecurityMaskValid; }
		}

		public bool PublishWorksheet
		{
			get { return this._publishWorksheet; }
			set { this._publishWorksheet = value; }
		}

		public bool PublishCube
		{
			get { return this._publishCube; }
			set { this._publishCube = value; }
		}

		public String CubeQueryBuffer
		{
			get { return this._cubeQueryBuffer; }
			set { this._cubeQueryBuffer = value; }
		}

		public bool PublishDocument
		{
			get { return this._publishDocument; }
			set { this._publishDocument = value; }
		}

		public VisionExecutiveWorksheet ParentSheet
		{
			get { return this._parentSheet; }
		}

		public String Title
		{
			get { return this._title; }
		}

		public String SheetID
		{
			get { return this._sheetID; }
		}

		public VisionExecutiveSheetCategory Category
		{
			get { return this._category; }
		}
	}
}

// Stand-in for Torvodex.onVision.WSDataProvider.Books: the report-book data objects of the report server.
using System;
using System.Collections.Generic;

namespace Torvodex.onVision.WSDataProvider.Books
{
	/// <summary>A report of a book.</summary>
	public class BookReport
	{
		public Guid ID { get; set; }
		public string LocalizedName { get; set; }
		public int Position { get; set; }
		public bool IsChild { get; set; }
		public string ReportFileName { get; set; }
	}

	/// <summary>A report book: its reports in order.</summary>
	public class ReportBook : XmlObject
	{
		public ReportBook() { Reports = new List<BookReport>(); }
		public Guid ID { get; set; }
		public string LocalizedName { get; set; }
		public List<BookReport> Reports { get; set; }
	}

	/// <summary>A folder of the book tree with its books and sub-folders.</summary>
	public class BookFolder
	{
		public BookFolder() { Folders = new List<BookFolder>(); Books = new List<ReportBook>(); }
		public Guid ID { get; set; }
		public string LocalizedName { get; set; }
		public List<BookFolder> Folders { get; set; }
		public List<ReportBook> Books { get; set; }
	}

	/// <summary>The book tree: its top folders.</summary>
	public class BookTree : XmlObject
	{
		public BookTree() { Folders = new List<BookFolder>(); }
		public List<BookFolder> Folders { get; set; }
	}
}

namespace LansaRio.Common.Util.Document
{
	/// <summary>
	/// Iterates over a Document tree structure
	/// </summary>
	public class DocumentIterator
	{
		#region Attributes
		private Document _currentDoc = null;
		private Section _currentSection = null;
		private Paragraph _currentParagraph = null;
		private Table _currentTable = null;
		private TableCell _currentTableCell = null;
		private TextElement _currentTextElement = null;

		private IDocumentContentHandler _handler;
		#endregion Attributes

		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		public DocumentIterator()
		{

		} 
		#endregion Constructors

		#region Public Methods
		/// <summary>
		/// Walks the given Document tree structure, calling handler's callback methods.
		/// </summary>
		/// <remarks>
		/// For every (event) notification, the appropriate callback method
		/// in the handler gets called. In addition, this iterator offers public
		/// properites that let the handler find out where in the Document tree the
		/// current notification comes from. 
		/// </remarks>
		/// <param name="doc">The root of the document tree structure</param>
		/// <param name="handler">Handler (implementing the IDocumentContentHandler interface) that gets notified when Document elements are encountered</param>
		public void WalkDocument(Document doc, IDocumentContentHandler handler)
		{
			// The handler is kept until the next walk, so one iterator must not walk two documents
			// at once.
			this._handler = handler;
			ProcessDocument(doc);
		} 
		#endregion Public Methods

		#region Properties
		/// <summary>
		/// The Document that is currently processed
		/// </summary>
		public Document CurrentDocument
		{
			get
			{
				return this._currentDoc;
			}
		}

		/// <summary>
		/// The Section that is currently processed
		/// </summary>
		public Section CurrentSection
		{
			get
			{
				return this._currentSection;
			}
		}

		/// <summary>
		/// The Paragraph that is currently processed
		/// </summary>
		public Paragraph CurrentParagraph
		{
			get
			{
				return this._currentParagraph;
			}
		}

		/// <summary>
		/// The Table that is currently processed
		/// </summary>
		public Table CurrentTable
		{
			get
			{
				return this._currentTable;
			}
		}

		/// <summary>
		/// The TableCell that is currently processed
		/// </summary>
		public TableCell CurrentTableCell
		{
			get
			{
				return this._currentTableCell;
			}
		}

		/// <summary>
		/// The TextElement that is currently processed
		/// </summary>
		public TextElement CurrentTextElement
		{
			get
			{
				return this._currentTextElement;
			}
		} 
		#endregion Properties

		#region Private methods
		/// <summary>
		/// Processes a Document, which is the top-level of the tree structure
		/// </summary>
		/// <param name="doc"></param>
		private void ProcessDocument(Document doc)
		{
			// Saves the outer value and restores it after the children, so the Current properties
			// stay right while nested elements are walked.
			Document oldParent = this._currentDoc;
			this._currentDoc = doc;
			this._handler.OnDocumentStart(this._currentDoc);

			foreach (Section child in this._currentDoc.Sections)
				ProcessSection(child);
			
			this._handler.OnDocumentEnd(this._currentDoc);
			this._currentDoc = oldParent;
		}

		/// <summary>
		/// Processes a Section
		/// </summary>
		/// <param name="section"></param>
		private void ProcessSection(Section section)
		{
			Section oldParent = this._currentSection;
			this._currentSection = section;
			this._handler.OnSectionStart(section);

			// Sections may nest; any content that is not a section, paragraph or table is silently
			// skipped.
			foreach (Content child in section.Content)
			{
				if (child is Section)
					ProcessSection(child as Section);
				else if (child is Paragraph)
					ProcessParagraph(child as Paragraph);
				else if (child is Table)
					ProcessTable(child as Table);
			}
			
			this._handler.OnSectionEnd(section);
			this._currentSection = oldParent;
		}

		/// <summary>
		/// Processes a Paragraph
		/// </summary>
		/// <param name="paragraph"></param>
		private void ProcessParagraph(Paragraph paragraph)
		{
			Paragraph oldParent = this._currentParagraph;
			this._currentParagraph = paragraph;
			this._handler.OnParagraphStart(paragraph);

			foreach (TextElement child in paragraph.TextElements)
				ProcessTextElement(child);

			this._handler.OnParagraphEnd(paragraph);
			this._currentParagraph = oldParent;
		}

		/// <summary>
		/// Processes a Table
		/// </summary>
		/// <param name="table"></param>
		private void ProcessTable(Table table)
		{
			Table oldParent = this._currentTable;
			this._currentTable = table;
			// flag whether or not a cell should be processed
			bool[,] cellusage = new bool[table.Rows, table.Columns];
			// first check which cells should not get processed (because of a cell span)
			for(int i = 0; i < table.Rows; i++)
			{
				for (int j = 0; j < table.Columns; j++)
				{
					cellusage[i,j] = true;
				}
			}
			// check for all cells if another must be skipped because of a cell span
			for(int i = 0; i < table.Rows; i++)
			{
				for (int j = 0; j < table.Columns; j++)
				{
					if(cellusage[i,j])
					{
						TableCell tableCell = table[i,j];
						if(tableCell != null)
						{
							// Example: a 2x2 span at (0,0) clears (0,0), (0,1), (1,0) and (1,1),
							// then sets (0,0) back to true.
							if(tableCell.HorizSpan > 1 || tableCell.VertSpan > 1)
							{
								for(int k = 0; k < tableCell.VertSpan; k++)
								{
									for(int l = 0; l < tableCell.HorizSpan; l++)
									{
										// Spans that run past the table edge are clipped, not
										// rejected.
										if((i + k < table.Rows) && (j + l < table.Columns))
										{
											cellusage[i + k, j + l] = false;
										}
									}
								}
								// restore the tablecell flag - it was just used to indicate the cell span
								cellusage[i,j] = true;
							}
						}
					}
				}
			}

			this._handler.OnTableStart(table);
			for(int i = 0; i < table.Rows; i++)
			{
				this._handler.OnTableRowStart(table, i);
				for (int j = 0; j < table.Columns; j++)
				{
					if(cellusage[i,j])
					{
						// Row start and end events fire even for rows whose every cell is covered
						// by a span.
						ProcessTableCell( table, i, j );
					}
				}
				this._handler.OnTableRowEnd(table, i);
			}
			this._handler.OnTableEnd(table);
			this._currentTable = oldParent;
		}

		/// <summary>
		/// Processes the table cell
		/// </summary>
		/// <param name="table"></param>
		/// <param name="row"></param>
		/// <param name="col"></param>
		private void ProcessTableCell(Table table, int row, int col)
		{
			// Null cells still raise start and end events, with a null cell.
			TableCell oldParent = this._currentTableCell;
			this._currentTableCell = table[row, col];

			this._handler.OnTableCellStart(table, row, col, this._currentTableCell);

			if(this._currentTableCell != null)
			{
				foreach (Content child in this._currentTableCell.Content)
				{
					if (child is Section)
						ProcessSection(child as Section);
					else if (child is Paragraph)
						ProcessParagraph(child as Paragraph);
					else if (child is Table)
						ProcessTable(child as Table);
				}
			}
			
			this._handler.OnTableCellEnd(table, row, col, table[row, col]);
			
			// Restored rather than reset to null, so after a nested table finishes,
			// CurrentTableCell is the outer cell again.
			this._currentTableCell = oldParent;
		}

		/// <summary>
		/// Processes the TextElement
		/// </summary>
		/// <param name="text"></param>
		private void ProcessTextElement(TextElement text)
		{
			// Text elements have no children, so the start and end events fire back to back.
			TextElement oldParent = this._currentTextElement;
			this._currentTextElement = text;

			this._handler.OnTextElementStart(text);
			this._handler.OnTextElementEnd(text);

			this._currentTextElement = oldParent;
		}

		#endregion Private methods
	}
}

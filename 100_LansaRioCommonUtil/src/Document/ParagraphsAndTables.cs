using System;
using System.Collections;
using System.Drawing;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Document
{
	/// <summary>
	/// Text element within document
	/// </summary>
	public class TextElement
	{
		/// <summary>
		/// Constructor, clones style
		/// </summary>
		/// <param name="other">Other element</param>
		public TextElement(TextElement other)
		{
			// The text string is shared, but the style is cloned so edits to this element's style
			// do not reach the source element.
			_text = other._text;
			// clone the style
			_style = new TextStyle(other._style);
		}

		/// <summary>
		/// Constructor, default style
		/// </summary>
		/// <param name="text">Text</param>
		public TextElement(string text) : this (text, TextStyle.Default)
		{
		}

		/// <summary>
		/// General constructor
		/// </summary>
		/// <param name="text">Text</param>
		/// <param name="textStyle">Text style</param>
		public TextElement(string text, TextStyle textStyle)
		{
			// A null text is rejected here, so Text is never null for any element built through
			// this constructor or the Text setter.
			NullArgumentException.Check("text", text);

			_text = text;
			// A null style falls back to a fresh blank style rather than TextStyle.Default, so the
			// element always owns a non-null style of its own.
			if (textStyle != null) 
			{
				// clone the style
				_style = new TextStyle(textStyle);
			}
			else
			{
				_style = new TextStyle();
			}
		}

		/// <summary>
		/// Text accessor
		/// </summary>
		public string Text
		{
			get
			{
				return _text;
			}
			set
			{
				NullArgumentException.Check("value", value);

				_text = value;
			}
		}

		/// <summary>
		/// Text style accessor
		/// </summary>
		public TextStyle Style
		{
			get
			{
				return _style;
			}
			set
			{
				// Unlike the constructors, the setter stores the given style without cloning it,
				// so later changes to that style object show through in this element.
				if (value != null) 
				{
					_style = value;
				}
				else
				{
					_style = new TextStyle();
				}
			}
		}

		/*
		 * Private methods and attributes
		 */

		/// <summary>
		/// Holds the text string
		/// </summary>
		private string _text;

		/// <summary>
		/// Holds the text style
		/// </summary>
		private TextStyle _style;
	}

	/// <summary>
	/// Defines the style of a paragraph
	/// </summary>
	public class ParagraphStyle
	{
		/// <summary>
		/// Default constructor, a blank style
		/// </summary>
		public ParagraphStyle()
		{	
			_indent = 0;
			_spaceBefore = 0;
			_spaceAfter = 0;
			_horizAlign = TextHAlign.Unspecified;
			_backgroundColour = ColourSpecifier.Unspecified;
			_textStyle = new TextStyle();
			_styleName = null;
		}

		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="other">other style to copy</param>
		public ParagraphStyle(ParagraphStyle other)
		{
			// just copy the numeric fields
			_indent = other._indent;
			_spaceBefore = other._spaceBefore;
			_spaceAfter = other._spaceAfter;
			_horizAlign = other._horizAlign;

			// clone the contained objects
			_backgroundColour = new ColourSpecifier(other._backgroundColour);
			// Both contained objects are cloned, so changing the copy's colour or text style
			// leaves the original untouched; the style name is a string and is shared.
			_textStyle = new TextStyle(other._textStyle);

			// copy strings
			_styleName = other._styleName;
		}

		/// <summary>
		/// Basic constructor
		/// </summary>
		/// <param name="indent">Indet</param>
		public ParagraphStyle(int indent) : this()
		{
			_indent = indent;
		}

		/// <summary>
		/// More complex constructor
		/// </summary>
		/// <param name="indent">Indent</param>
		/// <param name="spaceBefore">Space before</param>
		/// <param name="spaceAfter">Space after</param>
		public ParagraphStyle(int indent, int spaceBefore, int spaceAfter) : this(indent)
		{
			_spaceBefore = spaceBefore;
			_spaceAfter = spaceAfter;
		}

		/// <summary>
		/// General constructor
		/// </summary>
		/// <param name="indent">Indent before first line</param>
		/// <param name="spaceBefore">Space before paragraph</param>
		/// <param name="spaceAfter">Space after paragraph</param>
		/// <param name="textStyle">Text style</param>
		public ParagraphStyle(int indent, int spaceBefore, int spaceAfter,
			TextStyle textStyle) 
			: this(indent, spaceBefore, spaceAfter)
		{
			// A null text style keeps the blank TextStyle set by the default constructor, so
			// TextStyle is non-null after construction.
			if (textStyle != null)
			{
				// clone text style
				_textStyle = new TextStyle(textStyle);
			}
		}

		/// <summary>
		/// General constructor
		/// </summary>
		/// <param name="indent">Indent before first line</param>
		/// <param name="spaceBefore">Space before paragraph</param>
		/// <param name="spaceAfter">Space after paragraph</param>
		/// <param name="hAlign">Horizontal alignment</param>
		/// <param name="backgroundColour">Background colour</param>
		public ParagraphStyle(int indent, int spaceBefore, int spaceAfter,
			TextHAlign hAlign,
			ColourSpecifier backgroundColour) : this() 
		{
			_indent = indent;
			_spaceBefore = spaceBefore;
			_spaceAfter = spaceAfter;
			_horizAlign = hAlign;

			// clone background colour
			_backgroundColour = new ColourSpecifier(backgroundColour);
		}

		/// <summary>
		/// General constructor
		/// </summary>
		/// <param name="indent">Indent before first line</param>
		/// <param name="spaceBefore">Space before paragraph</param>
		/// <param name="spaceAfter">Space after paragraph</param>
		/// <param name="hAlign">Horizontal alignment</param>
		/// <param name="backgroundColour">Background colour</param>
		/// <param name="textStyle">Text style</param>
		public ParagraphStyle(int indent, int spaceBefore, int spaceAfter, 
			TextHAlign hAlign,
			ColourSpecifier backgroundColour,
			TextStyle textStyle) 
			: this (indent, spaceBefore, spaceAfter, hAlign, backgroundColour)
		{
			// A null text style leaves the blank TextStyle from the chained default constructor in
			// place.
			if (textStyle != null) 
			{
				// clone text style
				_textStyle = new TextStyle(textStyle);
			}
		}

		/// <summary>
		/// Only the name is set; every other field keeps the blank defaults from the parameterless
		/// constructor.
		/// </summary>
		public ParagraphStyle(string styleName) : this()
		{
			_styleName = styleName;
		}

		/// <summary>
		/// Indent before first line accessor
		/// </summary>
		public int Indent
		{
			get
			{
				return _indent;
			}
			set
			{
				_indent = value;
			}
		}

		/// <summary>
		/// Space before accessor
		/// </summary>
		public int SpaceBefore
		{
			get
			{
				return _spaceBefore;
			}
			set
			{
				_spaceBefore = value;
			}
		}

		/// <summary>
		/// Space After accessor
		/// </summary>
		public int SpaceAfter
		{
			get
			{
				return _spaceAfter;
			}
			set
			{
				_spaceAfter = value;
			}
		}

		/// <summary>
		/// The horizontal alignment
		/// </summary>
		public TextHAlign HorizAlign
		{
			get
			{
				return _horizAlign;
			}
			set
			{
				_horizAlign = value;
			}
		}

		/// <summary>
		/// The background colour
		/// </summary>
		public ColourSpecifier BackgroundColour
		{
			set
			{
				_backgroundColour = value;
			}
			get
			{
				return _backgroundColour;
			}
		}

		/// <summary>
		/// The name of this style
		/// </summary>
		public string StyleName
		{
			get
			{
				return _styleName;
			}
			set
			{
				_styleName = value;
			}
		}

		/// <summary>
		/// Text style of paragraph
		/// </summary>
		public TextStyle TextStyle
		{
			get
			{
				return _textStyle;
			}
			// The setter stores the reference as given and accepts null, so TextStyle can be null
			// after construction even though no constructor leaves it so.
			set
			{
				_textStyle = value;
			}
		}

		/*
		 * Private single methods and attributes
		 */

		/// <summary>
		/// Indent before first line
		/// </summary>
		private int _indent;

		/// <summary>
		/// Space before paragraph
		/// </summary>
		private int _spaceBefore;

		/// <summary>
		/// Space After paragraph
		/// </summary>
		private int _spaceAfter;

		/// <summary>
		/// Horizontal alignment
		/// </summary>
		private TextHAlign _horizAlign;

		/// <summary>
		/// Background colour
		/// </summary>
		private ColourSpecifier _backgroundColour;

		/// <summary>
		/// Text style
		/// </summary>
		private TextStyle _textStyle;

		/// <summary>
		/// Name
		/// </summary>
		private string _styleName;

	}

	/// <summary>
	/// Paragraph consisting of a series of TextElements
	/// </summary>
	public class Paragraph : Content
	{
		/// <summary>
		/// Empty contructor
		/// </summary>
		public Paragraph()
		{
			_texts = new ArrayList();
			_style = new ParagraphStyle();
		}

		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="other"></param>
		public Paragraph(Paragraph other)
		{
			// copy each text element
			_texts = new ArrayList(other._texts.Count);
			// Each element is copied through the TextElement copy constructor, so the new
			// paragraph shares text strings but not styles with the source.
			for (int i = 0; i < other._texts.Count; i++) 
			{
				_texts.Add(new TextElement(other._texts[i] as TextElement));
			}

			// clone style
			_style = new ParagraphStyle(other._style);
		}

		/// <summary>
		/// Constructor that creates paragraph with given style and nothing in it
		/// </summary>
		/// <param name="paraStyle">Paragraph style</param>
		public Paragraph(ParagraphStyle paraStyle)
		{
			_texts = new ArrayList();
			// clone style
			if (paraStyle != null) 
			{
				_style = new ParagraphStyle (paraStyle);
			}
			else
			{
				_style = new ParagraphStyle();
			}
		}

		/// <summary>
		/// Constructor that create paragraph with one text element with default style
		/// </summary>
		/// <param name="text">Text</param>
		public Paragraph(string text) : this()
		{
			CreateNewTextElement(text);
		}

		/// <summary>
		/// Constructor that creates paragraph with one text element with default style
		/// </summary>
		/// <param name="paraStyle">Paragraph style</param>
		/// <param name="text">Text</param>
		public Paragraph(ParagraphStyle paraStyle, string text) : this()
		{
			// clone style
			if (paraStyle != null) 
			{
				_style = new ParagraphStyle (paraStyle);
			}
			else
			{
				_style = new ParagraphStyle();
			}
			CreateNewTextElement(text);
		}

		/// <summary>
		/// Constructor that creates paragraph with one text element
		/// </summary>
		/// <param name="text">Text</param>
		/// <param name="style">Style</param>
		public Paragraph(string text, TextStyle style) : this()
		{
			if (style != null) 
			{
				// clone style
				CreateNewTextElement(text, new TextStyle(style));
			}
			else
			{
				CreateNewTextElement(text);
			}
		}

		/// <param name="paraStyle">Paragraph style</param>
		/// <param name="text">Text</param>
		/// <param name="style">Style</param>
		public Paragraph(ParagraphStyle paraStyle, string text, TextStyle style) : this()
		{
			// clone style
			if (paraStyle != null) 
			{
				_style = new ParagraphStyle (paraStyle);
			}
			else
			{
				_style = new ParagraphStyle();
			}			
			// clone style
			if (style != null) 
			{
				CreateNewTextElement(text, new TextStyle (style));
			}
			else
			{
				CreateNewTextElement(text);
			}
		}

		/// <summary>
		/// Constructor that creates paragraph with text and alignment
		/// </summary>
		/// <param name="text">Text</param>
		/// <param name="hAlign">Horizontal alignment</param>
		public Paragraph(string text, TextHAlign hAlign) : this()
		{
			CreateNewTextElement(text);
			// The alignment is set on the style created by the chained default constructor, so it
			// must follow this() and cannot be lost by a later style assignment here.
			Style.HorizAlign = hAlign;
		}

		/// <summary>
		/// Constructor that creates paragraph with text and alignment
		/// </summary>
		/// <param name="text">Text</param>
		/// <param name="style">Style</param>
		/// <param name="hAlign">Horizontal alignment</param>
		public Paragraph(string text, TextStyle style, TextHAlign hAlign) : this()
		{
			if (style != null) 
			{
				// Unlike the other constructors, the style is passed without an extra clone;
				// TextElement clones it anyway, so the result is the same.
				CreateNewTextElement(text, style);
			}
			else 
			{
				CreateNewTextElement(text);
			}
			Style.HorizAlign = hAlign;
		}

		/// <summary>
		/// Constructor that creates paragraph containing given text element
		/// </summary>
		/// <param name="text">Text</param>
		public Paragraph(TextElement text) : this()
		{
			AddText(text);
		}

		/// <summary>
		/// Constructor that creates paragraph containing given text element
		/// </summary>
		/// <param name="paraStyle">Paragraph style</param>
		/// <param name="text">Text</param>
		public Paragraph(ParagraphStyle paraStyle, TextElement text) : this()
		{
			// clone style
			if (paraStyle != null) 
			{
				_style = new ParagraphStyle (paraStyle);
			}
			else
			{
				_style = new ParagraphStyle();
			}
			AddText(text);
		}

		/// <summary>
		/// Constructor that creates paragraph containing given text element and alignment
		/// </summary>
		/// <param name="text">Text</param>
		/// <param name="hAlign">Horizontal alignment</param>
		public Paragraph(TextElement text, TextHAlign hAlign) : this()
		{
			AddText(text);
			Style.HorizAlign = hAlign;
		}

		/// <summary>
		/// Gets the number of text elements in this paragraph
		/// </summary>
		public int Count
		{
			get
			{
				return _texts.Count;
			}
		}

		/// <summary>
		/// Gets the text element at given index
		/// </summary>
		public TextElement this[int index]
		{
			get
			{
				if (index < 0 || index >= _texts.Count) 
				{
					throw new ArgumentOutOfRangeException("index");
				}

				return (TextElement) _texts[index];
			}
		}

		/// <summary>
		/// Gets all the text elements in this paragraph
		/// </summary>
		public TextElement[] TextElements
		{
			get
			{
				return (TextElement[])_texts.ToArray(typeof(TextElement));
			}
		}

		/// <summary>
		/// Add a text element to the paragraph
		/// </summary>
		/// <param name="textElement">Text element to add</param>
		public void AddText(TextElement textElement)
		{
			// Text is only split when a start marker has a matching closing bracket; otherwise the
			// element is added as the same object the caller passed in.
			if (ContainsStyleInfo(textElement))
			{
				// split text element into more than one
				TextElement[] splitElems = SplitTextElement(textElement);
				// The split pieces are new elements, so the caller's element itself is not stored
				// in the paragraph when markup is present.
				foreach (TextElement elem in splitElems)
				{
					_texts.Add(elem);
				}
			}
			else
			{
				// don't bother splitting
				_texts.Add(textElement);
			}
		}

		/// <summary>
		/// Splits inline markup into separate elements. For "a[style:b]c[/style]d" the pieces are
		/// "a" in the element's style, "c" in the style parsed from "b", and "d" back in the
		/// element's style.
		/// </summary>
		private TextElement[] SplitTextElement(TextElement elem)
		{
			ArrayList splitElems = new ArrayList();
			TextStyle style = elem.Style;
			int from = 0;
			int start_spec = 0, term_spec = 0;				// indices
			// The loop ends once neither a start marker nor a terminator remains past the current
			// position.
			while (start_spec >= 0 || term_spec >= 0)
			{
				start_spec = elem.Text.IndexOf(START_STYLE_SPECIFIER, from);
				term_spec = elem.Text.IndexOf(STYLE_TERMINATOR, from);
				// When both markers are present only the earlier one is handled this pass; the
				// other is found again on the next pass.
				if (start_spec >= 0 && term_spec >= 0)
				{
					// take both into account
					if (start_spec < term_spec)
					{
						term_spec = -1;
					}
					else
					{
						start_spec = -1;
					}
				}
				if (start_spec >= 0)
				{
					// start style spec. found
					int start = START_STYLE_SPECIFIER.Length + start_spec;
					int end = elem.Text.IndexOf(END_STYLE_SPECIFIER, start);
					// The closing bracket is searched from after the start marker, so it is always
					// past index zero when found and any positive index counts as a match.
					if (end > 0)
					{
						// push old element onto vector
						int close = end;
						string styleString = elem.Text.Substring(start, close - start);
						// The text before the marker is pushed in the style that was active until
						// now, which may yield an empty element when two markers are adjacent.
						string text = elem.Text.Substring(from, start_spec - from);
						splitElems.Add(new TextElement(text, style));
						// save style to use as next pair up
						style = new TextStyle(styleString);
						from = end + END_STYLE_SPECIFIER.Length;
					}
					else
					{
						// no end, so don't take any notice and copy rest of text as is
						splitElems.Add(new TextElement(elem.Text.Substring(from), style));
						// An unclosed start marker ends parsing; the rest of the text, marker
						// included, stays literal in the current style.
						from = elem.Text.Length;
					}
				}
				else if (term_spec >= 0)
				{
					// terminator found
					// push old element onto vector
					splitElems.Add(new TextElement(elem.Text.Substring(from, term_spec - from), style));
					// set default style
					style = elem.Style;
					// A terminator always returns to the element's original style, so styles do
					// not nest; an inner terminator ends every open style.
					from = term_spec + STYLE_TERMINATOR.Length;
				}
			}
			// Trailing text after the last marker is added only if it is non-empty, so text ending
			// in a marker gives no empty last element.
			if (from < elem.Text.Length)
			{
				splitElems.Add(new TextElement(elem.Text.Substring(from), style));
			}

			return (TextElement[])splitElems.ToArray(typeof(TextElement));
		}

		private static string START_STYLE_SPECIFIER = "[style:";
		private static string END_STYLE_SPECIFIER = "]";
		private static string STYLE_TERMINATOR = "[/style]";

		/// <summary>
		/// Uses the same rule as the splitter: a start marker counts only if a closing bracket
		/// follows it.
		/// </summary>
		private bool ContainsStyleInfo(TextElement elem)
		{
			return ContainsStyleInfo(elem.Text);
		}

		private bool ContainsStyleInfo(string str)
		{
			int start_spec = str.IndexOf(START_STYLE_SPECIFIER);
			if (start_spec != -1) 
			{
				int end = 
					str.IndexOf(END_STYLE_SPECIFIER, start_spec + START_STYLE_SPECIFIER.Length);
				if (end > 0)
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Creates a new text element at the end of the list with default style and given text
		/// </summary>
		/// <param name="text">Text</param>
		/// <returns>New text element added</returns>
		public TextElement AddText(string text)
		{
			TextElement elem = new TextElement(text);
			AddText(elem);

			return elem;
		}

		/// <summary>
		/// Creates a new text element at the end of the list with the given style and text
		/// </summary>
		/// <param name="text">Text</param>
		/// <param name="style">Style</param>
		/// <returns>New text element added</returns>
		public TextElement AddText(string text, TextStyle style)
		{
			TextElement elem = new TextElement(text, style);
			AddText(elem);

			return elem;
		}

		/// <summary>
		/// Inserts a text element into the list at the given index
		/// </summary>
		/// <param name="index">Index</param>
		/// <param name="textElement">Text element</param>
		public void InsertText(int index, TextElement textElement)
		{
			// An index equal to Count is allowed and appends at the end.
			if (index < 0 || index > _texts.Count) 
			{
				throw new ArgumentOutOfRangeException("index");
			}

			// Inserted elements bypass markup splitting, unlike AddText, so any style markup in
			// their text stays literal.
			_texts.Insert(index, textElement);		
		}

		/// <summary>
		/// Insert a text element into the list at the given index
		/// </summary>
		/// <param name="index">Index</param>
		/// <param name="text">Text</param>
		/// <returns>The text element inserted</returns>
		public TextElement InsertText(int index, string text)
		{
			if (index < 0 || index > _texts.Count) 
			{
				throw new ArgumentOutOfRangeException("index");
			}

			TextElement elem = new TextElement(text);
			_texts.Insert(index, elem);

			return elem;
		}

		/// <summary>
		/// Insert a text element into the list at the given index
		/// </summary>
		/// <param name="index">Index</param>
		/// <param name="text">Text</param>
		/// <param name="style">Style</param>
		/// <returns>The text element inserted</returns>
		public TextElement InsertText(int index, string text, TextStyle style)
		{
			if (index < 0 || index > _texts.Count) 
			{
				throw new ArgumentOutOfRangeException("index");
			}

			TextElement elem = new TextElement(text, style);
			_texts.Insert(index, elem);	

			return elem;
		}

		/// <summary>
		/// Creates a new text element at the end of the list with default style and given text
		/// </summary>
		/// <param name="text">Text</param>
		/// <returns>New text element added</returns>
		/// <remarks>Method maintained for backwards compatability</remarks>
		public TextElement CreateNewTextElement(string text)
		{
			return AddText(text);
		}

		/// <summary>
		/// Creates a new text element at the end of the list with the given style and text
		/// </summary>
		/// <param name="text">Text</param>
		/// <param name="textStyle">Style</param>
		/// <returns>New text element added</returns>
		/// <remarks>Method maintained for backwards compatability</remarks>
		public TextElement CreateNewTextElement(string text, TextStyle textStyle)
		{
			return AddText(text, textStyle);
		}

		/// <summary>
		/// Gets/Sets the style of the paragraph
		/// </summary>
		public ParagraphStyle Style
		{
			get
			{
				return _style;
			}
			set 
			{
				_style = value;
			}
		}

		/*
		 * Private single methods and atributes
		 */

		/// <summary>
		/// Text elements contained by paragraph
		/// </summary>
		private ArrayList _texts;

		/// <summary>
		/// The style of the paragraph
		/// </summary>
		private ParagraphStyle _style;
	}

	/// <summary>
	/// Holds the style information for a table
	/// </summary>
	public class TableStyle
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public TableStyle()
		{
			_indent = 0;
			_horizAlign = TextHAlign.Unspecified;
			_borderWidth = 0;
			_cellSpacing = 0;
			// Cell padding defaults to 1 on every side, while indent, border width and spacing
			// default to 0.
			_defaultCellTopPadding = 1;
			_defaultCellLeftPadding = 1;
			_defaultCellBottomPadding = 1;
			_defaultCellRightPadding = 1;
			_backgroundColour = ColourSpecifier.Unspecified;
			_defaultCellStyle = null;
			_columnHeaderCellStyle = null;
			_rowHeaderCellStyle = null;
			_styleName = null;
		}

		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="other">other TableStyle object</param>
		public TableStyle(TableStyle other)
		{
			// copy all the obvious stuff that does not need cloning
			_indent = other._indent;
			_horizAlign = other._horizAlign;
			_borderWidth = other._borderWidth;
			_cellSpacing = other._cellSpacing;
			_defaultCellTopPadding = other._defaultCellTopPadding;
			_defaultCellLeftPadding = other._defaultCellLeftPadding;
			_defaultCellBottomPadding = other._defaultCellBottomPadding;
			_defaultCellRightPadding = other._defaultCellRightPadding;

			// clone all contained object, where necessary
			if (other._backgroundColour != null) 
			{
				_backgroundColour = new ColourSpecifier(other._backgroundColour);
			}
			if (other._defaultCellStyle != null)
			{
				_defaultCellStyle = new TableCellStyle(other._defaultCellStyle);
			}
			if (other._columnHeaderCellStyle != null)
			{
				_columnHeaderCellStyle = new TableCellStyle(other._columnHeaderCellStyle);
			}
			if (other._rowHeaderCellStyle != null)
			{
				_rowHeaderCellStyle = new TableCellStyle(other._rowHeaderCellStyle);
			}
			
			// copy the strings
			_styleName = other._styleName;
		}

		public TableStyle(string styleName) : this()
		{
			_styleName = styleName;
		}

		/// <summary>
		/// Indet accessor
		/// </summary>
		public int Indent
		{
			get
			{
				return _indent;
			}
			set
			{
				_indent = value;
			}
		}

		/// <summary>
		/// Horizontal alignment accessor
		/// </summary>
		public TextHAlign HorizAlign
		{
			get
			{
				return _horizAlign;
			}
			set 
			{
				_horizAlign = value;
			}
		}

		/// <summary>
		/// Border width accessor
		/// </summary>
		public int BorderWidth
		{
			get
			{
				return _borderWidth;
			}
			set
			{
				_borderWidth = value;
			}
		}

		/// <summary>
		/// Cell spacing accessor
		/// </summary>
		public int CellSpacing
		{
			get
			{
				return _cellSpacing;
			}
			set
			{
				_cellSpacing = value;
			}
		}

		/// <summary>
		/// Default top padding accessor
		/// </summary>
		public int DefaultCellTopPadding 
		{
			get
			{
				return _defaultCellTopPadding;
			}
			set
			{
				_defaultCellTopPadding = value;
			}
		}
		
		/// <summary>
		/// Default left padding accessor
		/// </summary>
		public int DefaultCellLeftPadding 
		{
			get
			{
				return _defaultCellLeftPadding;
			}
			set
			{
				_defaultCellLeftPadding = value;
			}
		}

		/// <summary>
		/// Default bottom padding accessor
		/// </summary>
		public int DefaultCellBottomPadding 
		{
			get
			{
				return _defaultCellBottomPadding;
			}
			set
			{
				_defaultCellBottomPadding = value;
			}
		}
		
		/// <summary>
		/// Default right padding accessor
		/// </summary>
		public int DefaultCellRightPadding 
		{
			get
			{
				return _defaultCellRightPadding;
			}
			set
			{
				_defaultCellRightPadding = value;
			}
		}

		/// <summary>
		/// Background colour accessor
		/// </summary>
		public ColourSpecifier BackgroundColour
		{
			get
			{
				return _backgroundColour;
			}
			set
			{
				_backgroundColour = value;
			}
		}

		/// <summary>
		/// Default cell style accessor
		/// </summary>
		public TableCellStyle DefaultCellStyle
		{
			get
			{
				return _defaultCellStyle;
			}
			set
			{
				_defaultCellStyle = value;
			}
		}

		/// <summary>
		/// Column header cell style accessor
		/// </summary>
		public TableCellStyle ColumnHeaderCellStyle
		{
			get
			{
				return _columnHeaderCellStyle;
			}
			set
			{
				_columnHeaderCellStyle = value;
			}
		}

		/// <summary>
		/// Row header cell style accessor
		/// </summary>
		public TableCellStyle RowHeaderCellStyle
		{
			get
			{
				return _rowHeaderCellStyle;
			}
			set
			{
				_rowHeaderCellStyle = value;
			}
		}

		/// <summary>
		/// The name of this style
		/// </summary>
		public string StyleName
		{
			get
			{
				return _styleName;
			}
			set
			{
				_styleName = value;
			}
		}

		/*
		 * Private single methods and attributes
		 */

		/// <summary>
		/// Indent before first line
		/// </summary>
		private int _indent;

		/// <summary>
		/// Horizontal alignment
		/// </summary>
		private TextHAlign _horizAlign;

		/// <summary>
		/// Border width
		/// </summary>
		private int _borderWidth;

		/// <summary>
		/// Space between the cells
		/// </summary>
		private int _cellSpacing;

		/// <summary>
		/// Default padding of cell
		/// </summary>
		private int _defaultCellTopPadding;

		/// <summary>
		/// Default padding of cell
		/// </summary>
		private int _defaultCellLeftPadding;

		/// <summary>
		/// Default padding of cell
		/// </summary>
		private int _defaultCellBottomPadding;

		/// <summary>
		/// Default padding of cell
		/// </summary>
		private int _defaultCellRightPadding;

		/// <summary>
		/// Background colour
		/// </summary>
		private ColourSpecifier _backgroundColour;

		/// <summary>
		/// Style of default cell (default is null)
		/// </summary>
		private TableCellStyle _defaultCellStyle;

		/// <summary>
		/// Style of column headers (default is null)
		/// </summary>
		private TableCellStyle _columnHeaderCellStyle;

		/// <summary>
		/// Style of row headers (default is null)
		/// </summary>
		private TableCellStyle _rowHeaderCellStyle;

		/// <summary>
		/// Name
		/// </summary>
		private string _styleName;
	}

	/// <summary>
	/// Represents a table
	/// </summary>
	public class Table : Content
	{
		/// <summary>
		/// Empty constructor, zero rows and columns
		/// </summary>
		public Table()
		{
			_numRows = 0;
			_numCols = 0;
			_rows = new ArrayList();
			_style = new TableStyle();
			_caption = null;
		}

		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="other">other Table</param> 
		public Table(Table other) : this(other._numRows, other._numCols)
		{
			// deep copy each cell
			for (int i = 0; i < _numRows; i++) 
			{
				for (int j = 0; j < _numCols; j++) 
				{
					// Empty slots stay null in the copy instead of gaining a blank cell.
					if (other[i, j] != null) 
					{
						this[i, j] = new TableCell(other[i, j]);
					}
				}
			}

			// clone style
			_style = new TableStyle(other._style);

			// clone caption
			if (other._caption != null)
			{
				_caption = new Paragraph(other._caption);
			}
		}

		/// <summary>
		/// Contructor from style, zero rows and columns
		/// </summary>
		/// <param name="style">Style of table</param>
		public Table(TableStyle style) : this (0, 0)
		{
			if (style != null) 
			{
				_style = new TableStyle(style);
			}
		}

		/// <summary>
		/// Constructor, default style
		/// </summary>
		/// <param name="rows">Number of rows</param>
		/// <param name="columns">Number of columns</param>
		public Table(int rows, int columns) : this(new TableStyle(), rows, columns)
		{
		}

		/// <summary>
		/// General constructor
		/// </summary>
		/// <param name="style">Style of table</param>
		/// <param name="rows">Number of rows</param>
		/// <param name="columns">Number of columns</param>
		public Table(TableStyle style, int rows, int columns) : this()
		{
			// A null style keeps the blank TableStyle from the chained default constructor.
			if (style != null) 
			{
				_style = new TableStyle(style);
			}
			// Zero rows or columns are accepted; only negative counts are rejected.
			if (rows < 0) 
			{
				throw new ArgumentException("Illegal number of rows passed to Table constructor", "rows");
			}
			if (columns < 0)
			{
				throw new ArgumentException("Illegal number of columns passed to Table constructor", "columns");
			}

			_numRows = rows;
			_numCols = columns;
			_rows = new ArrayList(rows);

			// populate the structure with columns of null objects
			for (int i = 0; i < rows; i++) 
			{
				ArrayList row = new ArrayList(columns);
				for (int j = 0; j < columns; j++) 
				{
					row.Add(null);
				}
				_rows.Add(row);
			}
		}

		/// <summary>
		/// Gets the number of rows
		/// </summary>
		public int Rows
		{
			get
			{
				return _numRows;
			}
		}

		/// <summary>
		/// Gets the number of columns
		/// </summary>
		public int Columns
		{
			get
			{
				return _numCols;
			}
		}

		/// <summary>
		/// Indexer
		/// </summary>
		public TableCell this[int row, int col]
		{
			get
			{
				if (row < 0) 
				{
					throw new ArgumentOutOfRangeException("row");
				}
				if (col < 0) 
				{
					throw new ArgumentOutOfRangeException("col");
				}

				// Reading past the current size returns null rather than throwing, so callers
				// cannot tell an empty slot from one outside the table.
				if (row >= _numRows || col >= _numCols)
				{
					return null;
				}
				else
				{
					ArrayList rowList = (ArrayList) _rows[row];
					return (TableCell) rowList[col];
				}
			}
			set
			{
				if (row < 0) 
				{
					throw new ArgumentOutOfRangeException("row");
				}
				if (col < 0) 
				{
					throw new ArgumentOutOfRangeException("col");
				}

				// Writing past the edge grows the table: columns are widened first so that any
				// rows added next are built with the new width. For a 2 by 2 table, setting [3, 4]
				// gives 4 rows of 5 columns.
				if (col >= _numCols) 
				{
					// add columns to the back of each row
					for (int i = 0; i < _numRows; i++) 
					{
						ArrayList rowArr = (ArrayList) _rows[i];
						// The loop runs col - _numCols + 1 times, enough to make index col valid
						// in each existing row.
						for (int j = 0; j <= col - _numCols; j++)
						{
							rowArr.Add(null);
						}
					}
					// adjust the columns count accordingly (note it is one less, as index starts at 0)
					_numCols = col + 1;
				}
				if (row >= _numRows) 
				{
					// add empty columns to the end
					ArrayList rowArr = null;
					// Rows are appended until index row exists, each filled with nulls to the
					// current column count.
					for (int i = 0; i <= row - _numRows; i++)
					{
						rowArr = new ArrayList(_numCols);
						for (int j = 0; j < _numCols; j++) 
						{
							rowArr.Add(null);
						}
						// add column to rows
						_rows.Add(rowArr);
					}
					// adjust the row count accordingly (as above, one less than the index number)
					_numRows = row + 1;
				}
				// After growth both indices are in range, so this assignment cannot go out of
				// bounds.
				ArrayList newRow = (ArrayList) _rows[row];
				newRow[col] = value;
			}
		}

		/// <summary>
		/// Gets/Sets the table style
		/// </summary>
		public TableStyle Style
		{
			get
			{
				return _style;
			}
			set
			{
				_style = value;
			}
		}

		/// <summary>
		/// Gets/Sets the table caption
		/// </summary>
		public Paragraph Caption
		{
			get
			{
				return _caption;
			}
			set
			{
				_caption = value;
			}
		}

		/*
		 * Private single attributes and methods
		 */

		/// <summary>
		/// Rows
		/// </summary>
		private ArrayList _rows;
		
		/// <summary>
		/// Number of rows
		/// </summary>
		private int _numRows;

		/// <summary>
		/// Number of columns
		/// </summary>
		private int _numCols;

		/// <summary>
		/// Style of table
		/// </summary>
		private TableStyle _style;

		/// <summary>
		/// Table caption
		/// </summary>
		private Paragraph _caption;
	}




	/// <summary>
	/// Contains the style information for a table cell
	/// </summary>
	public class TableCellStyle
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public TableCellStyle()
		{
			_horzAlign = TextHAlign.Unspecified;
			_vertAlign = TextVAlign.Unspecified;
			_backgroundColour = ColourSpecifier.Unspecified;
			_textStyle = new TextStyle();
			_wrapMode = WrapMode.Unspecified;
		}

		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="other">other style to copy</param>
		public TableCellStyle(TableCellStyle other)
		{
			_horzAlign = other._horzAlign;
			_vertAlign = other._vertAlign;
			// clone
			_backgroundColour = new ColourSpecifier(other._backgroundColour);
			// clone
			_textStyle = new TextStyle(other._textStyle);
			_wrapMode = other._wrapMode;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="hAlign">Horizontal alignment</param>
		/// <param name="vAlign">Vertical alignment</param>
		public TableCellStyle(TextHAlign hAlign, TextVAlign vAlign) : this()
		{
			_horzAlign = hAlign;
			_vertAlign = vAlign;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="hAlign">Horizontal alignment</param>
		/// <param name="vAlign">Vertical alignment</param>
		/// <param name="wrapMode">Wrapping mode</param>
		public TableCellStyle(TextHAlign hAlign, 
			TextVAlign vAlign,
			WrapMode wrapMode) : this()
		{
			_horzAlign = hAlign;
			_vertAlign = vAlign;
			_wrapMode = wrapMode;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="backgroundColour">Background colour</param>
		public TableCellStyle(Color backgroundColour) : this()
		{
			_backgroundColour = new ColourSpecifier(backgroundColour);
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="backgroundColour">Background colour</param>
		/// <param name="textStyle">Text style</param>
		public TableCellStyle(Color backgroundColour, TextStyle textStyle) : this()
		{
			_backgroundColour = new ColourSpecifier(backgroundColour);
			if (textStyle != null)
			{
				// Here the caller's text style is stored without cloning, so later changes to it
				// affect this cell style; the same holds for the other constructors taking a text
				// style.
				_textStyle = textStyle;
			}
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="backgroundColour">Background colour</param>
		/// <param name="textStyle">Text style</param>
		/// <param name="wrapMode">Wrapping mode</param>
		public TableCellStyle(Color backgroundColour, 
			TextStyle textStyle,
			WrapMode wrapMode) : this()
		{
			_backgroundColour = new ColourSpecifier(backgroundColour);
			if (textStyle != null)
			{
				_textStyle = textStyle;
			}
			_wrapMode = wrapMode;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="textStyle">Text style</param>
		public TableCellStyle(TextStyle textStyle) : this()
		{
			if (textStyle != null)
			{
				_textStyle = textStyle;
			}
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="textStyle">Text style</param>
		/// <param name="wrapMode">Wrapping mode</param>
		public TableCellStyle(TextStyle textStyle,
			WrapMode wrapMode) : this()
		{
			if (textStyle != null)
			{
				_textStyle = textStyle;
			}
			_wrapMode = wrapMode;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="hAlign">Horizontal alignment</param>
		/// <param name="vAlign">Vertical alignment</param>
		/// <param name="backgroundColour">Background color</param>
		/// <param name="textStyle">Text style</param>
		public TableCellStyle(TextHAlign hAlign,
			TextVAlign vAlign,
			Color backgroundColour,
			TextStyle textStyle) : this()
		{
			_horzAlign = hAlign;
			_vertAlign = vAlign;
			_backgroundColour = new ColourSpecifier(backgroundColour);
			if (textStyle != null)
			{
				_textStyle = textStyle;
			}
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="hAlign">Horizontal alignment</param>
		/// <param name="vAlign">Vertical alignment</param>
		/// <param name="backgroundColour">Background color</param>
		/// <param name="textStyle">Text style</param>
		/// <param name="wrapMode">Wrapping mode</param>
		public TableCellStyle(TextHAlign hAlign,
			TextVAlign vAlign,
			Color backgroundColour,
			TextStyle textStyle,
			WrapMode wrapMode) : this()
		{
			_horzAlign = hAlign;
			_vertAlign = vAlign;
			_backgroundColour = new ColourSpecifier(backgroundColour);
			_wrapMode = wrapMode;
			if (textStyle != null)
			{
				_textStyle = textStyle;
			}
		}

		/// <summary>
		/// Horizontal alignment accessor
		/// </summary>
		public TextHAlign HorzAlign
		{
			get
			{
				return _horzAlign;
			}
			set
			{
				_horzAlign = value;
			}
		}

		/// <summary>
		/// Vertical alignment accessor
		/// </summary>
		public TextVAlign VertAlign
		{
			get
			{
				return _vertAlign;
			}
			set
			{
				_vertAlign = value;
			}
		}

		/// <summary>
		/// Background colour accessor
		/// </summary>
		public ColourSpecifier BackgroundColour
		{
			get
			{
				return _backgroundColour;
			}
			set
			{
				_backgroundColour = value;
			}
		}

		/// <summary>
		/// Text style accessor
		/// </summary>
		public TextStyle TextStyle
		{
			set
			{
				_textStyle = value;
			}
			get
			{
				return _textStyle;
			}
		}

		/// <summary>
		/// Wrapping mode accessor
		/// </summary>
		public WrapMode WrapMode
		{
			get
			{
				return _wrapMode;
			}
			set 
			{
				_wrapMode = value;
			}
		}

		/*
		 * Private single methods and attributes
		 */

		/// <summary>
		/// Horizontal alignment
		/// </summary>
		private TextHAlign _horzAlign;

		/// <summary>
		/// Vertical alignment
		/// </summary>
		private TextVAlign _vertAlign;

		/// <summary>
		/// Background colour
		/// </summary>
		private ColourSpecifier _backgroundColour;

		/// <summary>
		/// Text style
		/// </summary>
		private TextStyle _textStyle;

		/// <summary>
		/// Wrapping mode
		/// </summary>
		private WrapMode _wrapMode;
	}

	/// <summary>
	/// Describes a table cell
	/// </summary>
	public class TableCell
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public TableCell()
		{
			_content = new ArrayList();
			_style = new TableCellStyle();
			_horizSpan = 1;
			_vertSpan = 1;
		}

		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="other">other cell object to clone</param>
		public TableCell(TableCell other)
		{
			// copy content
			_content = new ArrayList(other._content.Count);
			for (int i = 0; i < other._content.Count; i++) 
			{
				// Only Section, Paragraph and Table content is copied; any other Content subtype
				// is dropped from the copy.
				if (other._content[i] is Section) 
				{
					// Section is tested before the other types, which matters if it shares a base
					// with Paragraph or Table.
					_content.Add(new Section(other._content[i] as Section));
				}
				else if (other._content[i] is Paragraph) 
				{
					_content.Add(new Paragraph(other._content[i] as Paragraph));
				}
				else if (other._content[i] is Table) 
				{
					_content.Add(new Table(other._content[i] as Table));
				}
			}

			// clone style
			_style = new TableCellStyle(other._style);

			// copy spans
			_horizSpan = other._horizSpan;
			_vertSpan = other._vertSpan;
		}

		/// <summary>
		/// Constructor, content as generic
		/// </summary>
		/// <param name="content">Content</param>
		public TableCell(Content content) : this()
		{
			AddContent(content);
		}

		/// <summary>
		/// Constructor, with style
		/// </summary>
		/// <param name="style">Style</param>
		public TableCell(TableCellStyle style)
		{
			_content = new ArrayList();
			if (style != null) 
			{
				// clone style
				_style = new TableCellStyle(style);
			}
			else
			{
				_style = new TableCellStyle();
			}
			_horizSpan = 1;
			_vertSpan = 1;
		}

		/// <summary>
		/// Constructor, content as generic with style
		/// </summary>
		/// <param name="content">Content</param>
		/// <param name="style">Style</param>
		public TableCell(TableCellStyle style, Content content) : this()
		{
			if (style != null) 
			{
				// clone style
				_style = new TableCellStyle(style);
			}
			AddContent(content);
		}

		/// <summary>
		/// Constructor, content as plain text
		/// </summary>
		/// <param name="style">Style</param>
		/// <param name="text">Text</param>
		public TableCell(TableCellStyle style, string text)
		{
			_content = new ArrayList();
			if (style != null) 
			{
				// clone style
				_style = new TableCellStyle(style);
			}
			else
			{
				_style = new TableCellStyle();
			}
			_horizSpan = 1;
			_vertSpan = 1;

			CreateNewParagraph(text);
		}

		/// <summary>
		/// Constructor, content as plain text given a text style
		/// </summary>
		/// <param name="style">Style</param>
		/// <param name="text">Text</param>
		/// <param name="textStyle">Text style</param>
		public TableCell(TableCellStyle style, string text, TextStyle textStyle)
		{
			_content = new ArrayList();
			if (style != null) 
			{
				// clone style
				_style = new TableCellStyle(style);
			}
			else
			{
				_style = new TableCellStyle();
			}
			_horizSpan = 1;
			_vertSpan = 1;

			CreateNewParagraph(text, textStyle);
		}

		/// <summary>
		/// Constructor, content as plain text
		/// </summary>
		/// <param name="text">Text</param>
		public TableCell(string text) : this()
		{
			CreateNewParagraph(text);
		}

		/// <summary>
		/// Constructor, content as plain text given a text style
		/// </summary>
		/// <param name="text">Text</param>
		/// <param name="style">Style</param>
		public TableCell(string text, TextStyle style) : this()
		{
			CreateNewParagraph(text, style);
		}

		/// <summary>
		/// Constructor, content as Paragraph
		/// </summary>
		/// <param name="paragraph">Paragraph</param>
		public TableCell(Paragraph paragraph) : this()
		{
			AddContent(paragraph);
		}

		/// <summary>
		/// Constructor, content as plain text element
		/// </summary>
		/// <param name="text">Text</param>
		public TableCell(TextElement text) : this()
		{
			CreateNewParagraph(text);
		}

		/// <summary>
		/// Gets the content of this table cell
		/// </summary>
		public Content[] Content
		{
			get
			{
				return (Content[])_content.ToArray(typeof(Content));
			}
		}

		/// <summary>
		/// Gets the number of content items in this paragraph
		/// </summary>
		public int Count
		{
			get
			{
				return _content.Count;
			}
		}

		/// <summary>
		/// Gets the content at given index
		/// </summary>
		public Content this[int index]
		{
			get
			{
				if (index < 0 || index >= _content.Count) 
				{
					throw new ArgumentOutOfRangeException("index");
				}

				return (Content) _content[index];
			}
		}

		/// <summary>
		/// Adds a content object to the table cell
		/// </summary>
		/// <param name="content">Content</param>
		public void AddContent(Content content)
		{
			NullArgumentException.Check("content", content);

			_content.Add(content);
			// The content is told which cell holds it; adding the same object to a second cell
			// updates that link to the newer cell.
			content.SetTableCell(this);
		}

		/// <summary>
		/// Inserts a content object to the table cell in the given position
		/// </summary>
		/// <param name="index">Index</param>
		/// <param name="content">Content</param>
		public void InsertContent(int index, Content content)
		{
			if (index < 0 || index > _content.Count) 
			{
				throw new ArgumentOutOfRangeException("index");
			}
			// The index is checked before null, so a bad index throws ArgumentOutOfRangeException
			// even when content is also null.
			NullArgumentException.Check("content", content);
			
			_content.Insert(index, content);
			content.SetTableCell(this);
		}

		/// <summary>
		/// Creates a new paragraph at the end of this table cell, containing no text
		/// </summary>
		/// <returns>New paragraph added</returns>
		public Paragraph CreateNewParagraph()
		{
			Paragraph para = new Paragraph();
			AddContent(para);
			return para;
		}

		/// <summary>
		/// Creates a new paragraph at the end of this table cell, containing the given text
		/// </summary>
		/// <param name="text">Text</param>
		/// <returns>New paragraph added</returns>
		public Paragraph CreateNewParagraph(string text)
		{
			Paragraph para = new Paragraph(text);
			AddContent(para);
			
			return para;
		}

		/// <summary>
		/// Creates a new paragraph at the end of this table cell, containing the given text
		/// </summary>
		/// <param name="text">Text</param>
		/// <param name="style">Style</param>
		/// <returns>New paragraph added</returns>
		public Paragraph CreateNewParagraph(string text, TextStyle style)
		{
			Paragraph para;
			if (style != null)
			{
				para = new Paragraph(text, style);
			}
			else
			{
				para = new Paragraph(text);
			}
			AddContent(para);
			
			return para;
		}

		/// <summary>
		/// Creates a new paragraph at the end of this table cell, containing the given text element
		/// </summary>
		/// <param name="text">Text element</param>
		/// <returns>New paragraph added</returns>
		public Paragraph CreateNewParagraph(TextElement text)
		{
			Paragraph para = new Paragraph(text);
			AddContent(para);
			
			return para;
		}

		/// <summary>
		/// Creates a new table at the end of this table cell
		/// </summary>
		/// <returns>New table added</returns>
		public Table CreateNewTable()
		{
			Table table = new Table();
			AddContent(table);
			
			return table;
		}

		/// <summary>
		/// Creates a new table at the end of this table cell
		/// </summary>
		/// <param name="numRows">Number of rows</param>
		/// <param name="numCols">Number of columns</param>
		/// <returns>New table added</returns>
		public Table CreateNewTable(int numRows, int numCols)
		{
			Table table = new Table(numRows, numCols);
			AddContent(table);
			
			return table;
		}

		/// <summary>
		/// Gets/Sets the style of this table cell
		/// </summary>
		public TableCellStyle Style
		{
			get
			{
				return _style;
			}
			set
			{
				_style = value;
			}
		}

		/// <summary>
		/// Gets/Sets the horizontal span of the cell
		/// </summary>
		public int HorizSpan
		{
			get
			{
				return _horizSpan;
			}
			set
			{
				// Spans below 1, including zero and negative values, are stored as 1, so a cell
				// always covers at least one row and one column.
				if (value >= 1)
				{
					_horizSpan = value;
				}
				else
				{
					// must be 1 or greater, so set to 1
					_horizSpan = 1;
				}
			}
		}

		/// <summary>
		/// Gets/Sets the vertical span of the cell
		/// </summary>
		public int VertSpan
		{
			get
			{
				return _vertSpan;
			}
			set
			{
				if (value >= 1)
				{
					_vertSpan = value;
				}
				else
				{
					// must be 1 or greater, so set to 1
					_vertSpan = 1;
				}
			}
		}

		/*
		 * Private single methods anda attributes
		 */

		/// <summary>
		/// Contents of the cell
		/// </summary>
		private ArrayList _content;

		/// <summary>
		/// Style of the cell
		/// </summary>
		private TableCellStyle _style;

		/// <summary>
		/// Number of columns the cell spans
		/// </summary>
		private int _horizSpan;

		/// <summary>
		/// Number of rows the cell spans
		/// </summary>
		private int _vertSpan;
	}

}

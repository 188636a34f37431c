using System;
using System.Collections;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Document
{
  /// <summary>
  /// Class used to represent a section in a format that is independent of both the
  /// technology used to produce the document and the technology used to render it.
  /// 
  /// A section is a block of content that may contain other sections, closely-related
  /// paragraphs of text or tables.
  /// </summary>
  public class Section : Content
  {

    /// <summary>
    ///  Creates a simple section
    /// </summary>
    public Section()
    {
      _content = new ArrayList();
      _style = new SectionStyle();
    }

    /// <summary> Copies a section and all its contents</summary>
    /// <param name='other'>Section with contents to copy</param>
    public Section(Section other)
    {
      // Only sections, paragraphs and tables are copied; any other kind of Content is left out of
      // the copy. Copied children are not linked back to this section through SetSection.
      _content = new ArrayList(other.Content.Length);
      for (int i = 0; i < other.Content.Length; i++)
      {
        if (other.Content[i] is Section)
        {
          _content.Add(new Section(other.Content[i] as Section));
        }
        else if (other.Content[i] is Paragraph)
        {
          _content.Add(new Paragraph(other.Content[i] as Paragraph));
        }
        else if (other.Content[i] is Table)
        {
          _content.Add(new Table(other.Content[i] as Table));
        }
      }

      // This reads other's private field directly, so a null Style on other makes the copy throw.
      _style = new SectionStyle(other._style);
    }

    /// <summary>
    /// Copy constructor that sets this sections style according to a given SectionStyle.
    /// </summary>
    /// <param name='style'>Style to copy</param>
    public Section(SectionStyle style)
      : this()
    {
      // A null style leaves the default style from this(), unlike the copying overloads of
      // CreateNewSection, which throw on null.
      if (style != null)
      {
        _style = new SectionStyle(style);
      }
    }

    /// <summary>
    /// Returns the contents of this section
    /// </summary>
    public Content[] Content
    {
      // As with Document.Sections, each read builds a new array; the copy constructor above reads
      // it several times per item.
      get { return (Content[])_content.ToArray(typeof(Content)); }
    }

    /// <summary>
    ///  Returns the number of items this section contains
    /// </summary>
    public int Count
    {
      get { return _content.Count; }
    }

    /// <summary>
    ///  Gets an item in this section by index number (items are numbered from 0 upwards)
    /// </summary>
    /// <param name="index">index must be >= 0 and < Count</param>
    /// <returns>the gets an item in this section</returns>
    public Content this[int index]
    {
      get 
      {
        if (index < 0 || index >= _content.Count)
        {
          throw new System.ArgumentOutOfRangeException("index");
        }
        return (Content)_content[index];
      }
    }

    /// <summary>
    ///  Add a content item to the end of the this section 
    /// </summary>
    /// <param name="content">non-null content to be added</param>
    public void AddContent(Content content)
    {
      NullArgumentException.Check("content", content);

      _content.Add(content);
      // Only the section back-link is set; a TableCell link set earlier is not cleared, so the
      // Content comment's rule of "not both" is not enforced here.
      content.SetSection(this);
    }

    /// <summary>
    /// Insert a content at the given position in this section.
    /// </summary>
    /// <param name="index">must be &gt;= 0 and &lt;= Count</param>
    /// <param name="content">non-null content to be inserted at  position 'index'</param>
    public void InsertContent(int index, Content content)
    {
      if (index < 0 || index > _content.Count)
      {
        throw new System.ArgumentOutOfRangeException("index");
      }
      NullArgumentException.Check("content", content);

      _content.Insert(index, content);
      content.SetSection(this);
    }

    /// <summary>
    ///  Add a section to the end of the this section 
    /// </summary>
    /// <param name="section">non-null section to be added</param>
    public void AddSection(Section section)
    {
      NullArgumentException.Check("section", section);

      _content.Add(section);
      // Sets the Content back-link, not SetDocument, so a nested section's Document property stays
      // null.
      section.SetSection(this);
    }

    /// <summary>
    /// Insert a section at the given position in this section.
    /// </summary>
    /// <param name="index">must be &gt;= 0 and &lt;= Count</param>
    /// <param name="section">non-null section to be inserted at  position 'index'</param>
    public void InsertSection(int index, Section section)
    {
      // Count is allowed as the index, which appends the section to the end.
      if (index < 0 || index > _content.Count)
      {
        throw new System.ArgumentOutOfRangeException("index");
      }
      NullArgumentException.Check("section", section);

      _content.Insert(index, section);
      section.SetSection(this);
    }

    /// <summary>
    ///  Creates a new Section, with normal style, and appends it to this section.
    /// </summary>
    /// <returns>an empty Section with normal style</returns>
    public Section CreateNewSection()
    {
      Section s = new Section();
      AddSection(s);
      return s;
    }

    /// <summary>
    /// Creates a new Section with the given style, and appends it to this section.
    /// </summary>
    /// <returns>an empty Section with the given style</returns>
    public Section CreateNewSection(SectionStyle style)
    {
      // The style is copied; a null style throws, whereas CreateNewTable(TableStyle) and
      // CreateNewParagraph(ParagraphStyle) treat null as the default.
      Section s = new Section( new SectionStyle(style) ); 
      AddSection(s);
      return s;
    }

    /// <summary>
    /// Creates a new empty paragraph, with normal style and appends it to this section.
    /// </summary>
    /// <returns>an empty paragraph with normal style</returns>
    public Paragraph CreateNewParagraph()
    {
      Paragraph para = new Paragraph();
      AddContent(para);
      return para;
    }

    /// <summary>
    /// Creates a new empty paragraph, with the given style, and appends it to this section.
    /// </summary>
    /// <returns>an empty paragraph with the given style</returns>
    public Paragraph CreateNewParagraph(ParagraphStyle paraStyle)
    {
      Paragraph para;

      // A null style falls back to the parameterless Paragraph constructor and does not pass null
      // on.
      if (paraStyle != null)
      {
        para = new Paragraph(paraStyle);
      }
      else
      {
        para = new Paragraph();
      }
      AddContent(para);
      return para;
    }

    /// <summary>
    /// Creates a new paragraph with the given text with normal style and appends it to this section.
    /// </summary>
    /// <param name='text'>Text for the new paragraph</param>
    /// <returns>a new paragraph using the given text and with normal style </returns>
    public Paragraph CreateNewParagraph(string text)
    {
      Paragraph para = new Paragraph(text);
      AddContent(para);
      return para;
    }

    /// <summary>
    /// Creates a new paragraph with the given text, style and appends it to this section.
    /// </summary>
    /// <param name='paraStyle'>Style to use for paragraph</param>
    /// <param name='text'>Text for the new paragraph</param>
    /// <returns>a new paragraph using the given text and the given paragraph style</returns>
    public Paragraph CreateNewParagraph(ParagraphStyle paraStyle, string text)
    {
      Paragraph para;

      if (paraStyle != null)
      {
        para = new Paragraph(paraStyle, text);
      }
      else
      {
        para = new Paragraph(text);
      }

      AddContent(para);
      return para;
    }

    /// <summary>
    /// Creates a new paragraph with the given text and style, with normal paragraph style 
    /// and appends it to this section.
    /// </summary>
    /// <param name='text'>Text for the new paragraph</param>
    /// <param name='style'>Text style to use</param>
    /// <returns>a new paragraph using the given text and text style</returns>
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
    /// Creates a new paragraph with the given text and style, with paragraph style 
    /// and appends it to this section.
    /// </summary>
    /// <param name='paraStyle'>paragraph style to use</param>
    /// <param name='text'>Text for the new paragraph</param>
    /// <param name='style'>text style to use</param>
    /// <returns>a new paragraph using the given text and text style</returns>
    public Paragraph CreateNewParagraph(ParagraphStyle paraStyle, string text, TextStyle style)
    {
      Paragraph para;
      
      // Each null style chooses the overload that leaves that part at its default, so Paragraph
      // never receives a null style.
      if (paraStyle != null)
      {
          if (style != null)
          {
              para = new Paragraph(paraStyle, text, style);
          }
          else
          {
              para = new Paragraph(paraStyle, text);
          }
      }
      else
      {
          if (style != null)
          {
              para = new Paragraph(text, style);
          }
          else
          {
              para = new Paragraph(text);
          }
      }

      AddContent(para);
      return para;
    }

    /// <summary>
    /// Creates a new empty Table with normal style and appends it to this section.
    /// </summary>
    /// <returns> an empty Table with normal style</returns>
    public Table CreateNewTable()
    {
      Table table = new Table();
      AddContent(table);
      return table;
    }

    /// <summary>
    /// Creates a new empty Table with the given style and appends it to this section.
    /// </summary>
    /// <returns> an empty Table with the given style</returns>
    public Table CreateNewTable(TableStyle style)
    {
      Table table;
      if (style != null)
      {
          table = new Table(style);
      }
      else
      {
        table = new Table();
      }
      AddContent(table);
      return table;
    }

    /// <summary>
    /// Creates a new empty Table with the given size and appends it to this section.
    /// </summary>
    /// <param name="numRows">Must be at least 1</param>
    /// <param name="numCols"> Must be at least 1</param>
    /// <returns> an empty Table with the given size</returns>
    public Table CreateNewTable(int numRows, int numCols)
    {
      Table table = new Table(numRows, numCols);
      AddContent(table);
      return table;
    }

    /// <summary>
    /// Creates a new empty Table with the given size and style and appends it to this section.
    /// </summary>
    /// <param name="numRows">Must be at least 1</param>
    /// <param name="numCols"> Must be at least 1</param>
    /// <returns> an empty Table with the given size</returns>
    public Table CreateNewTable(TableStyle style, int numRows, int numCols)
    {
      Table table;

      if (style != null)
      {
          table = new Table(style, numRows, numCols);
      }
      else
      {
        table = new Table(numRows, numCols);
      }
      AddContent(table);
      return table;
    }    

    /// <summary>
    /// Returns the document which this section is part of (if any)
    /// </summary>
    public Document Document
    {
      get
      {
        return _document;
      }
    }

    /// <summary>
    /// The style for this section
    /// </summary>
    public SectionStyle Style
    {
      get { return _style;}
      set { _style = value;}
    }

    internal void SetDocument(Document document)
    {
      NullArgumentException.Check("document", document);
      // Only the most recent document is kept; the section is not removed from any document it was
      // in before.
      _document = document;
	}


		// Content contained in this section
    private ArrayList _content;

    // Document this section is contained in (if any) 
    private Document _document;

    // Style information for this section
    private SectionStyle _style;

  }
}

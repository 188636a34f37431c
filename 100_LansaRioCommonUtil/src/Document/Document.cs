using System;
using System.Collections;

using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Document
{
  /// <summary>
  /// Class used to hold the styles for sections in a document
  /// </summary>
  public class SectionStyleCollection
  {
    public SectionStyle this[string styleName]
    {
      get
      {
        if (_styles != null)
        {
          // A missing name gives null, because Hashtable returns null for an absent key. The keys
          // are case-sensitive.
          return (SectionStyle)(_styles[styleName]);
        }
        return null;
      }
      set
      {
        // The table is created only when the first style is set, so a collection that is never
        // written holds no table.
        if ( _styles == null )
        {
          _styles = new Hashtable();
        }
        _styles[styleName] = value;
      }
    }

    private Hashtable _styles;
  }


  /// <summary>
  /// Class used to represent a document in a format that is independent of both the
  /// technology used to produce the document and the technology used to render it.
  /// </summary>
  public class Document
  {
    /// <summary>
    /// Constructor
    /// </summary>
    public Document()
    {
      _sections = new ArrayList();
      _paperColour = ColourSpecifier.Unspecified;
      _textStyle = TextStyle.Default;
    }
    /// <summary>Copies this document and all its contents.</summary>
    public Document(Document other)
    {
      // Each section is deep-copied. The copies are given this document through SetDocument.
      // DocumentStyles and Title are not copied.
      _sections = new ArrayList(other.Sections.Length);
      for (int i = 0; i < other.Sections.Length; i++)
      {
        Section copy = new Section(other.Sections[i]);
        _sections.Add(copy);
        copy.SetDocument(this);
      }
      _paperColour = new ColourSpecifier(other.PaperColour);
      _textStyle = new TextStyle(other.TextStyle);
    }

    /// <summary>
    ///  Gets an array with all the top-level sections in the document
    /// </summary>
    public Section[] Sections
    {
      // A new array is returned on every read, so changes to it do not alter the document. Loops
      // that read Sections[i] repeat the copy each time.
      get { return (Section[])_sections.ToArray(typeof(Section)); }
    }

    /// <summary>
    ///  Gets the number of top-level sections in the document
    /// </summary>
    public int Count
    {
      get { return _sections.Count; }
    }

    /// <summary>
    /// Index operator - returns one of the top-level sections of the document
    /// </summary>
    /// <param name="index">index must be >= 0 and < Count</param>
    /// <returns> a top-level section </returns>
    public Section this[int index]
    {
      get 
      {
        if (index < 0 || index >= _sections.Count)
        {
          throw new System.ArgumentOutOfRangeException("index");
        }
        return (Section)_sections[index];
      }
    }

    /// <summary>
    ///  Add a section to this document. The section is added at the end of the document.
    /// </summary>
    /// <param name="section">a non-null section to be added to this document</param>
    public void AddSection(Section section)
    {
      NullArgumentException.Check("section", section);

      _sections.Add(section);
      // The back-link is set after the add. A section added to a second document keeps only its
      // latest document and stays in both lists.
      section.SetDocument(this);
    }

    /// <summary>
    /// Insert a section at the given position in this document.
    /// </summary>
    /// <param name="index">must be &gt;= 0 and &lt;= Count</param>
    /// <param name="section">non-null section to be inserted at  position 'index'</param>
    public void InsertSection(int index, Section section)
    {
      // Count itself is allowed as the index, which appends to the end.
      if (index < 0 || index > _sections.Count)
      {
        throw new System.ArgumentOutOfRangeException("index");
      }
      NullArgumentException.Check("section", section);

      _sections.Insert(index, section);
      section.SetDocument(this);
    }

    /// <summary>
    /// Creates a new section with a simple style and appends it to the end of this document 
    /// </summary>
    /// <returns> an empty simple section</returns>
    public Section CreateNewSection()
    {
      Section section = new Section();
      AddSection(section);
      return section;
    }

    /// <summary>
    /// Creates a new section with the given style and appends it to the end of this document 
    /// </summary>
    /// <returns> an empty section with the given style</returns>
    public Section CreateNewSection(SectionStyle style)
    {
      // The style is copied, so later changes to the caller's style object do not reach this
      // section. A null style throws inside the SectionStyle copy constructor.
      Section section = new Section( new SectionStyle(style));
      AddSection(section);
      return section;
    }

    /// <summary>
    /// Title of the document (may be null)
    /// </summary>
    public TextElement Title
    {
      get { return _title; }
      // The summary says null is allowed, yet the setter rejects null; the title can only be null
      // if it was never set.
      set { NullArgumentException.Check("value", value); _title = value; }
    }
    /// <summary>
    /// Colour of the paper that will be used to print the document (may be Unspecified). 
    /// </summary>
    public ColourSpecifier PaperColour
    {
      get { return _paperColour; }
      // The paper colour is stored by reference and not copied, so the caller and the document
      // share one ColourSpecifier.
      set { _paperColour = value; }
    }
    /// <summary>
    /// Fallback style for the document - used for any text that doesn't have a more specific style. 
    /// </summary>
    public TextStyle TextStyle
    {
      get { return _textStyle; }
      set { _textStyle = value; }
    }
    /// <summary>
    /// Styles contained in this document 
    /// </summary>
    public StylesCollection DocumentStyles
    {
      get { return _documentStyles; }
      set { _documentStyles = value; }
    }

    // Top-level sections in the document
    private ArrayList _sections;  
    // Document text information

    private TextElement _title;   
    private ColourSpecifier _paperColour;
    private TextStyle _textStyle;
    private StylesCollection _documentStyles;
  }
}

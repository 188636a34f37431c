using System;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Document
{
  /// <summary>
  /// The document style for a section of a document.
  /// </summary>
  public class SectionStyle
  {
    /// <summary>
    /// Construct a new SectionStyle with default values
    /// </summary>
    public SectionStyle()
    {
      _indent = 0;
      _spaceBefore = 0;
      _spaceAfter = 0;
      // Null means the style is not based on a named document style.
      _styleName = null;
      // Each style gets its own Unspecified instance, because that property builds a new object
      // each time.
      _backgroundColour = ColourSpecifier.Unspecified;
    }
    /// <summary> Copy constructor</summary>
    public SectionStyle( SectionStyle other )
    {
      _indent = other._indent;
      _spaceBefore = other._spaceBefore;
      _spaceAfter = other._spaceAfter;
      _styleName = other._styleName;
      // The background colour is shared by reference and not copied, unlike in TextStyle's copy
      // constructor, so changes through one style show in the other.
      _backgroundColour = other._backgroundColour;
    }



    /// <summary>
    /// Constructs a new SectionStyle with the given indent, but other values set to defaults.
    /// </summary>
    /// <param name="indent">Section indent</param>
    public SectionStyle(int indent) : this()
    {
      // This assigns the field directly and skips the non-negative check in Indent, so a negative
      // indent can be built here.
      _indent = indent;
    }

    /// <summary>
    /// Constructs a new SectionStyle with the given indent and before/after offsets, 
    /// but other values set to defaults.
    /// </summary>
    /// <param name="indent">section indent</param>
    /// <param name="spaceBefore">space before section</param>
    /// <param name="spaceAfter">space after section</param>
    public SectionStyle(int indent, int spaceBefore, int spaceAfter) : this()
    {
      _indent = indent;
      _spaceBefore = spaceBefore;
      _spaceAfter = spaceAfter;
    }

    /// <summary>
    /// Constructs a new SectionStyle based on the named document style
    /// </summary>
    /// <param name="styleName">styleName non-null (and must NOT be empty string)</param>
    public SectionStyle(string styleName) : this()
    {
      // This chains to this(), so the background colour starts as Unspecified. No
      // check for null or empty is made, whatever the parameter comment says.
      StyleName = styleName;
    }

    /// <summary>
    ///  Indentation of the section of text relative to the document margins.
    ///  Must be greater than or equal to zero.
    /// </summary>
    public int Indent
    {
      get 
      { 
        return _indent; 
      }
      set 
      {
        if (value < 0)
        {
          // Only Indent is range-checked; SpaceBefore and SpaceAfter take any value, negatives
          // included.
          throw new ArgumentOutOfRangeException("value");
        }
        _indent = value; 
      }
    }

   /// <summary>
    ///  Amount of additional vertical space to be left before this section
    /// </summary>
    public int SpaceBefore
    {
      get { return _spaceBefore; }
      set { _spaceBefore = value; }
    }
    /// <summary>
    ///  Amount of additional vertical space to be left after this text
    /// </summary>
    public int SpaceAfter
    {
      get { return _spaceAfter; }
      set { _spaceAfter = value; }
    }

    /// <summary>
    ///  Colour of the background (may be '<code>Unspecified</code>').<br>
    ///
    ///  Note that this only applies to this section - if there is a fallback for this
    ///  property somewhere up the hierarchy it may still render something.
    /// </summary>
    public ColourSpecifier BackgroundColour
    {
      get { return _backgroundColour; }
      set { _backgroundColour = value; }
    }

    /// <summary>
    /// Style name this style is based on (may be null)
    /// </summary>
    public string StyleName
    {
      get { return _styleName; }
      set { _styleName = value; }
    }

    // Section indent
    private int _indent;
    // Offsets
    private int _spaceBefore;
    private int _spaceAfter;
   
    // Style to base this one on
    private string _styleName;
    // Section background colour
    private ColourSpecifier _backgroundColour;
  }
}

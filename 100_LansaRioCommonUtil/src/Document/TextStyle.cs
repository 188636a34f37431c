namespace LansaRio.Common.Util.Document
{
  /// <summary>
  ///  The document style for a piece of text.
  ///</summary>
  public class TextStyle
  {
    /// <summary>
    /// Construct a new TextStyle with default values
    /// </summary>
    public TextStyle()
    {
      // Defaults are the Unspecified values and empty colours, so a new style reports Empty as
      // true.
      _fontFamily = FontFamily.Unspecified;
      _textSize = TextSize.Unspecified;
      _textFace = TextFace.Unspecified;
      _textColour = ColourSpecifier.Unspecified;
      _backgroundColour = ColourSpecifier.Unspecified;
      _styleName = null;
    }

   /// <summary> Copy constructor</summary>
    public TextStyle(TextStyle other)
    {
      _fontFamily = other._fontFamily;
      _textSize = other._textSize;
      _textFace = other._textFace;
      // The colours are copied so the new style does not share them with other. A null colour in
      // other throws here.
      _textColour = new ColourSpecifier(other._textColour);
      _backgroundColour = new ColourSpecifier(other._backgroundColour);
      _styleName = other._styleName;
    }

    /// <summary>
    /// Construct a new TextStyle with the given font family.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="family">'family' must be one of the supported font families</param>
    public TextStyle(FontFamily family) : this()
    {
      _fontFamily = family;
    }
    /// <summary>
    /// Construct a new TextStyle with the given font family and size.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="family">'family' must be one of the supported font families</param>
    /// <param name="size">'size' must be one of the supported font sizes</param>
    public TextStyle(FontFamily family, TextSize size) : this(family)
    {
      _textSize = size;
    }
    /// <summary>
    /// Construct a new TextStyle with the given font family and face.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="family">'family' must be one of the supported font families</param>
    /// <param name="face">'face' must be one of the supported font faces</param>
    public TextStyle(FontFamily family, TextFace face) : this(family)
    {
      _textFace = face;
    }

    /// <summary>
    /// Construct a new TextStyle with the given font family, size and face.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="family">'family' must be one of the supported font families</param>
    /// <param name="size">'size' must be one of the supported font sizes</param>
    /// <param name="face">'face' must be one of the supported font faces</param>
    public TextStyle(FontFamily family, TextSize size, TextFace face) : this(family, size)
    {
      _textFace = face;
    }

    /// <summary>
    /// Construct a new TextStyle with the given font family and colour.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="family">'family' must be one of the supported font families</param>
    /// <param name="colour">Colour of text</param>
    public TextStyle(FontFamily family, ColourSpecifier colour) : this(family)
    {
      // The colour is copied, so the caller can still change its own object. A null colour throws.
      _textColour = new ColourSpecifier(colour);
    }

    /// <summary>
    /// Construct a new TextStyle with the given font family, size and colour.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="family">'family' must be one of the supported font families</param>
    /// <param name="size">'size' must be one of the supported font sizes</param>
    /// <param name="colour">Colour of text</param>
    public TextStyle(FontFamily family, TextSize size, ColourSpecifier colour) : this(family, size)
    {
      _textColour = new ColourSpecifier(colour);
    }

    /// <summary>
    /// Construct a new TextStyle with the given font family face and colour.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="family">'family' must be one of the supported font families</param>
    /// <param name="face">'face' must be one of the supported font faces</param>
    /// <param name="colour">Colour of text</param>
    public TextStyle(FontFamily family, TextFace face, ColourSpecifier colour) : this(family, face)
    {
      _textColour = new ColourSpecifier(colour);
    }

    /// <summary>
    /// Construct a new TextStyle with the given font family, size, face and colour.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="family">'family' must be one of the supported font families</param>
    /// <param name="size">'size' must be one of the supported font sizes</param>
    /// <param name="face">'face' must be one of the supported font faces</param>
    /// <param name="colour">Colour of text</param>
    public TextStyle(FontFamily family, TextSize size, TextFace face, ColourSpecifier colour) : this(family, size, face)
    {
      _textColour = new ColourSpecifier(colour);
    }

    /// <summary>
    /// Construct a new TextStyle with the given font family, size, text, face setting  text and background colours
    /// to the given values.
    /// </summary>
    /// <param name='family'>'family' must be one of the supported font families</param>
    /// <param name='size'>'size' must be one of the supported font sizes</param>
    /// <param name='face'>'face' must be one of the supported font faces</param>
    /// <param name='colour'>Colour of text</param>
    /// <param name='backgroundColour'>Colour of background</param>
    public TextStyle(FontFamily family, TextSize size, TextFace face, ColourSpecifier colour, ColourSpecifier backgroundColour) : this(family, size, face, colour)
    {
      _backgroundColour = new ColourSpecifier(backgroundColour);
    }

    /// <summary>
    /// Construct a new TextStyle with the given text size.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name='textSize'>'textSize' must be one of the supported font sizes</param>
    public TextStyle(TextSize textSize) : this()
    {
      _textSize = textSize;
    }

    /// <summary>
    /// Construct a new TextStyle with the given face.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="textFace">'textFace' must be one of the supported font faces</param>
    public TextStyle(TextFace textFace) : this()
    {
      _textFace = textFace;
    }

    /// <summary>
    /// Construct a new TextStyle with the given text size and face.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="textSize">'textSize' must be one of the supported font sizes</param>
    /// <param name="textFace">'textFace' must be one of the supported font faces</param>
    public TextStyle(TextSize textSize, TextFace textFace) : this(textSize)
    {
      _textFace = textFace;
    }

    /// <summary>
    /// Construct a new TextStyle with the given text size, face and colour.
    /// The other style information will be left at default values.
    /// </summary>
    /// <param name="textSize">'textSize' must be one of the supported font sizes</param>
    /// <param name="textFace">'textFace' must be one of the supported font faces</param>
    /// <param name="textColour">Colour of text</param>
    public TextStyle(TextSize textSize, TextFace textFace, ColourSpecifier textColour) : this(textSize, textFace)
    {
      _textColour = new ColourSpecifier(textColour);
    }

    /// <summary>
    /// Construct a new TextStyle based on the given named document style
    /// </summary>
    /// <param name='styleName'>'styleName' must be one of the available styles in the document.</param>
     public TextStyle(string styleName) : this()
    {
      // The name is not checked against any document here.
      StyleName = styleName;
    }

    /// <summary>Gets the font to be used for the text (may be Unspecified).</summary>
    public FontFamily FontFamily
    {
      get { return _fontFamily; }
      set { _fontFamily = value; }
    }

    /// <summary>
    /// Gets the size to use for displaying the text - may be <seealso cref="TextSize.Unspecified" /> to use underlying document default.
    /// </summary>
    public TextSize TextSize
    {
      get { return _textSize;}
      set { _textSize = value; }
    }

    /// <summary>
    /// Gets or sets the font face/style to use for displaying the text - may be <seealso cref="TextFace.Unspecified" /> to use underlying document default.
    /// </summary>
    public TextFace TextFace
    {
      get { return _textFace;}
      set { _textFace = value; }
    }

    /// <summary>
    /// Gets or sets the colour to use for displaying the text - may be Unspecified to use underlying document default.
    /// </summary>
    public ColourSpecifier TextColour
    {
      get { return _textColour;}
      // The setters store the object as given, with no copy and no null check. A null makes
      // HasTextColour and Empty throw.
      set { _textColour = value; }
    }

    /// <summary>
    /// Gets or sets the background colour behind the text - may be Unspecified to use underlying document default.
    /// </summary>
    public ColourSpecifier BackgroundColour
    {
      get { return _backgroundColour;}
      set { _backgroundColour = value; }
    }

    /// <summary>
    /// Gets or sets whether the text is displayed in bold
    /// </summary>
    public bool Bold
    {
      get { return (_textFace & TextFace.Bold) == TextFace.Bold;}
      set 
      { 
        if (value)
        { 
          // TextFace is used as a bit-flag set, so each flag can be set or cleared without
          // touching the others.
          _textFace |= TextFace.Bold;
        }
        else
        {
          _textFace &= ~TextFace.Bold;
        }
      }
    }

    /// <summary>
    /// Gets or sets whether the text is displayed in italics
    /// </summary>
    public bool Italic
    {
      get { return (_textFace & TextFace.Italic) == TextFace.Italic;}
      set 
      { 
        if (value)
        { 
          _textFace |= TextFace.Italic;
        }
        else
        {
          _textFace &= ~TextFace.Italic;
        }
      }
    }

    /// <summary>
    /// Gets or sets whether the text is underlined
    /// </summary>
    public bool Underline
    {
      get { return (_textFace & TextFace.Underline) == TextFace.Underline;}
      set 
      { 
        if (value)
        { 
          _textFace |= TextFace.Underline;
        }
        else
        {
          _textFace &= ~TextFace.Underline;
        }
      }
    }

    /// <summary>
    /// Gets or sets whether the text is displayed in subscript
    /// </summary>
    public bool Subscript
    {
      get { return (_textFace & TextFace.Subscript) == TextFace.Subscript;}
      set 
      { 
        if (value)
        { 
          // Subscript and superscript are kept mutually exclusive, so turning one on always clears
          // the other.
          _textFace &= ~TextFace.Superscript;     // Can't be both
          _textFace |= TextFace.Subscript;
        }
        else
        {
          _textFace &= ~TextFace.Subscript;
        }
      }
    }

    /// <summary>
    /// Gets or sets whether the text is displayed in superscript
    /// </summary>
    public bool Superscript
    {
      get { return (_textFace & TextFace.Superscript) == TextFace.Superscript;}
      set 
      { 
        if (value)
        { 
          _textFace &= ~TextFace.Subscript;     // Can't be both
          _textFace |= TextFace.Superscript;
        }
        else
        {
          _textFace &= ~TextFace.Superscript;
        }
      }
    }

    /// <summary>
    /// Returns 'true' if font family is specified (i.e FontFamilyUnspecified is not selected)
    /// </summary>
    public bool HasFontFamily
    {
      get { return _fontFamily != FontFamily.Unspecified; }
    }

    /// <summary>
    /// Returns 'true' if text size is specified (i.e FontSizeUnspecified is not selected)
    /// </summary>
    public bool HasTextSize
    {
      get { return _textSize != TextSize.Unspecified; }
    }

    /// <summary>
    /// Returns 'true' if text face is specified (i.e FontFaceUnspecified is not selected)
    /// </summary>
    public bool HasTextFace
    {
      // A face that had flags set and then all of them cleared only counts as unspecified if
      // TextFace.Unspecified is the zero value.
      get { return _textFace != TextFace.Unspecified; }
    }

    /// <summary>
    /// returns 'true' if a text colour is specified
    /// </summary>
    public bool HasTextColour
    {
      get { return !_textColour.Empty; }
    }

    /// <summary>
    /// returns 'true' if a background colour is specified
    /// </summary>
    public bool HasBackgroundColour
    {
      get { return !_backgroundColour.Empty; }
    }

    /// <summary>
    /// returns 'false' if  there is some text style information specified
    /// </summary>
    public bool Empty
    {
      // The style name is not counted, so a style holding only a StyleName still reports Empty as
      // true.
      get { return !(HasFontFamily || HasTextSize || HasTextFace || HasTextColour || HasBackgroundColour ); }
    }

    /// <summary>
    /// Style name this style is based on (may be null)
    /// </summary>
    public string StyleName
    {
      get { return _styleName; }
      set { _styleName = value; }
    }

    /// <summary>
    /// A default text style that should work in any document
    /// </summary>
    public static TextStyle Default
    {
      // A new instance each time, so changing the default of one document does not affect another.
      get { return new TextStyle(); } 
    }

    // Text style information
    private FontFamily _fontFamily;
    private TextSize _textSize;
    private TextFace _textFace;
    
    private ColourSpecifier _textColour;
    private ColourSpecifier _backgroundColour;

    // Style to base this one on
    private string _styleName;
  }
}

namespace LansaRio.Common.Util {
  using System.Text;

  /// <summary>
  /// Utility class for HTML string manipulations.
  /// This class is a basic HTML utility.
  /// </summary>
  public class HtmlUtil {

    /// <summary>
    /// HTML font face specifications.
    /// </summary>
    public enum FontFace {
      /// <summary>
      /// Serif font.
      /// </summary>
      SERIF = 0,
      /// <summary>
      /// Sans-Serif font face.
      /// </summary>
      SANS_SERIF = 1,
      /// <summary>
      /// Cursive font face.
      /// </summary>
      CURSIVE = 2,
      /// <summary>
      /// Fantasy font face.
      /// </summary>
      FANTASY = 3,
      /// <summary>
      /// Monospace font face.
      /// </summary>
      MONOSPACE = 4
    }

    // Common HTML statements.
    private static string HTML_NEWLINE = "<br>";
    private static string HTML_PARAGRAPH = "<p>";
    private static string HTML_START_INDENT = "<blockquote>";
    private static string HTML_END_INDENT = "</blockquote>";
    private static string HTML_START_BOLD = "<b>";
    private static string HTML_END_BOLD = "</b>";
    private static string HTML_LINE_SEPARATOR = "<hr/>";

    /// <summary>
    /// Each character's position selects the replacement at the same index in specialStrings, so
    /// the two must stay in step.
    /// </summary>
    private static string specialChars = "&<>\"";
    private static string[] specialStrings = { "&amp;", "&lt;", "&gt;", "&quot;" };

    private HtmlUtil() {
    }

    /// <summary>
    /// Return a HTML string fragment that represents the start of a tag
    /// that sets the colour of text within it.
    /// </summary>
    /// <param name="rgb">The RGB colour for the CSS font.</param>
    /// <returns>The start colour HTML string.</returns>
    /// <seealso cref="EndColour"/>
    public static string StartColour(string rgb) {
      return "<font color='" + rgb + "'>";
    }

    /// <summary>
    /// Return a HTML string fragment that represents the end of a tag
    /// to change the colour of the text.
    /// </summary>
    /// <returns>The end colour HTML string.</returns>
    /// <seealso cref="StartColour"/>
    public static string EndColour() {
      return "</font>";
    }

    /// <summary>
    /// Return a HTML string fragment that represents the start of a tag
    /// that sets the font of text including its size within it.
    /// </summary>
    /// <param name="face">The font face to use.</param>
    /// <param name="size">The size of the font (as an int).</param>
    /// <returns>The start font HTML string.</returns>
    /// <seealso cref="EndFont"/>
    public static string StartFont(FontFace face, int size) {
      return "<font "
	+ "face='"
	+ FontFaceToString(face)
	+ "' size='"
	+ size
	+ "'>";
    }

    /// <summary>
    /// Return a HTML string fragment that represents the start of a tag
    /// that sets the font of text including its size within it.
    /// </summary>
    /// <param name="size">The size of the font (as an int).</param>
    /// <returns>The start font HTML string.</returns>
    /// <seealso cref="EndFont"/>
    public static string StartFont(int size) {
      return "<font "
	+ "size='"
	+ size
	+ "'>";
    }

    /// <summary>
    /// Return a HTML string fragment that represents the start of a tag
    /// that sets the font of text including its size and colour within it.
    /// </summary>
    /// <param name="face">The font face to use.</param>
    /// <param name="size">The size of the font (as an int).</param>
    /// <param name="rgb">The RGB colour for the CSS font.</param>
    /// <returns>The start font HTML string.</returns>
    /// <seealso cref="EndFont"/>
    public static string StartFont(FontFace face, int size, string rgb) {
      return "<font "
	+ "face='"
	+ FontFaceToString(face)
	+ "' size='"
	+ size
	+ "' color='"
	+ rgb
	+ "'>";
    }

    /// <summary>
    /// Return a HTML string fragment that represents the start of a tag
    /// that sets the font of text including its size and colour within it.
    /// </summary>
    /// <param name="size">The size of the font (as an int).</param>
    /// <param name="rgb">The RGB colour for the CSS font.</param>
    /// <returns>The start font HTML string.</returns>
    /// <seealso cref="EndFont"/>
    public static string StartFont(int size, string rgb) {
      return "<font "
	+ "size='"
	+ size
	+ "' color='"
	+ rgb
	+ "'>";
    }

    /// <summary>
    /// Return a HTML string fragment that represents the end of a tag
    /// to change the font of the text.
    /// </summary>
    /// <returns>The HTML tag to end the change of font.</returns>
    /// <seealso cref="StartFont(FontFace,int,string)"/>
    public static string EndFont() {
      return "</font>";
    }

    /// <summary>
    /// Return a HTML string fragment that represents the start of a tag
    /// that indents text and sets the colour of the text within it.
    /// </summary>
    /// <param name="rgb">The RGB colour for the CSS font.</param>
    /// <returns>The start indent and colour HTML string.</returns>
    /// <seealso cref="EndColourIndent"/>
    public static string StartColourIndent(string rgb) {
      // Opens the indent before the colour, so EndColourIndent closes them in reverse order.
      return HTML_START_INDENT + StartColour(rgb);
    }

    /// <summary>
    /// Return a HTML string fragment that represents the end of a tag
    /// that sets the colour and indents the text.
    /// </summary>
    /// <returns>The end colour and indent HTML string.</returns>
    /// <seealso cref="StartColourIndent"/>
    public static string EndColourIndent() {
      return EndColour() + HTML_END_INDENT;
    }

    /// <summary>
    /// Return a HTML string fragment for indenting text.
    /// </summary>
    /// <returns>The start indent HTML string.</returns>
    /// <seealso cref="EndIndent"/>
    public static string StartIndent() {
      return HTML_START_INDENT;
    }

    /// <summary>
    /// Return a HTML string fragment for ending the indenting of text.
    /// </summary>
    /// <returns>The end indent HTML string.</returns>
    /// <seealso cref="StartIndent"/>
    public static string EndIndent() {
      return HTML_END_INDENT;
    }

    /// <summary>
    /// Return a HTML string fragment that inserts a new line.
    /// </summary>
    /// <returns>The new line HTML string.</returns>
    public static string NewLine() {
      return HTML_NEWLINE;
    }

    public static string LineSeparator() {
     return HTML_LINE_SEPARATOR;
    }

    /// <summary>
    /// Return a HTML string fragment that inserts a new paragraph.
    /// </summary>
    /// <returns>The new paragraph HTML string.</returns>
    public static string NewParagraph() {
      return HTML_PARAGRAPH;
    }

    /// <summary>
    /// Return a HTML string fragment that formats the given string as bold
    /// text.
    /// </summary>
    /// <param name="str">The string to convert to bold text.</param>
    /// <returns>The bold HTML string for the given string.</returns>
    public static string BoldText(string str) {
      return HTML_START_BOLD + str + HTML_END_BOLD;
    }

    /// <summary>
    /// Return a HTML string fragment for formatting into a bold font.
    /// </summary>
    /// <returns>The start bold HTML string.</returns>
    /// <seealso cref="EndBold"/>
    public static string StartBold() {
      return HTML_START_BOLD;
    }

    /// <summary>
    /// Return a HTML string fragment for ending the bold formatting of text.
    /// </summary>
    /// <returns>The end bold HTML string.</returns>
    /// <seealso cref="StartBold"/>
    public static string EndBold() {
      return HTML_END_BOLD;
    }

    /// <summary>
    /// Return a string representing the FontFace for use as a font face CSS
    /// in a font tag.
    /// </summary>
    /// <param name="face"></param>
    /// <returns>The font face CSS string.</returns>
    /// <seealso cref="StartFont(FontFace,int)"/>
    /// <seealso cref="StartFont(FontFace,int,string)"/>
    private static string FontFaceToString(FontFace face) {
      string str = "";
      switch (face) {
	case FontFace.SERIF:
	  str = "serif";
	  break;

        case FontFace.SANS_SERIF:
	  str = "sans-serif";
	  break;

        case FontFace.CURSIVE:
	  str = "cursive";
	  break;

        case FontFace.FANTASY:
	  str = "fantasy";
	  break;

        case FontFace.MONOSPACE:
	  str = "monospace";
	  break;

        // Any value outside the enum falls back to serif.
        default:
	  str = "serif";
	  break;
      }
      return str;
    }

    /// <summary>
    /// Converts special HTML charaters within a string to their HTML encoded
    /// equivlalents.
    /// List of special chars: &amp;, &lt;, &gt; and &quot;
    /// </summary>
    /// <param name="str">String to be encoded.</param>
    /// <returns>HTML safe version of the given string.</returns>
    public static string StringToHTMLString(string str) {
    // A null string throws. A string with no special characters is returned unchanged without
    // allocating. For "a<b" the result is "a&lt;b".
    int first;
   char[] search;

   search = specialChars.ToCharArray();
   first = str.IndexOfAny(search);
   if (first == -1) {
    return str;
   } else {
    StringBuilder dest = new StringBuilder(str.Length);
    int offset = 0;
    while (first != -1) {
     // Copies the text between the previous special character and this one, then the entity
     // replacing it.
     dest.Append(str, offset, first - offset);
     int index = specialChars.IndexOf(str[first]);
     dest.Append(specialStrings[index]);
     offset = first + 1;
     first = str.IndexOfAny(search, offset);
    }
    if (offset < str.Length) {
     dest.Append(str.Substring(offset));
    }
    return dest.ToString();
   }

    }
  }
}

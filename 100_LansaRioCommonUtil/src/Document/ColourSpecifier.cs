using System.Drawing;

namespace LansaRio.Common.Util.Document
{
  /// <summary>
  /// Describes colours - either as an absolute value or inherited from some other source or unspecified
  /// </summary>
  public class ColourSpecifier
  {
    /// <summary>
    /// Constructs an unspecified colour specifier
    /// </summary>
    public ColourSpecifier()
    {
      // The colour keeps the default Color value, so check Empty before reading Colour.
      _empty = true;
    }

    /// <summary>
    /// Constructs a colour specifier which is a copy of 'other'
    /// </summary>
    public ColourSpecifier(ColourSpecifier other)
    {
      _empty = other._empty;
      // Color is a value type, so this copy is independent of other.
      _colour = other._colour;
    }
    
    /// <summary>
    /// Constructs a colour specifier with the specified colour
    /// </summary>
    public ColourSpecifier(Color colour)
    {
      _empty = false;
      _colour = colour;
    }

    /// <summary>
    /// specified as true if the Specifier has no specific colour information
    /// </summary>
    public bool Empty
    {
      get { return _empty; }
    }

    public Color Colour
    {
      get { return _colour; }
    }

    /// <summary>
    /// Returns an empty/inherit colour specifier
    /// </summary>
    public static ColourSpecifier Unspecified
    {
      // A new instance is made on each read, so callers can change the result without affecting
      // others.
      get { return new ColourSpecifier(); }
    }

    // Colour information
    private bool _empty;
    private Color _colour;
  }
}

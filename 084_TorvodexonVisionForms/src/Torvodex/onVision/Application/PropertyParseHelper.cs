namespace Torvodex.onVision.Application
{
  using System;

  /// <summary>
  /// Hält eine Property zusammen mit ihrer Start-Position im String.
  /// </summary>
  internal class PropertyParseHelper
  {
    #region private (members)

    private Int32 _pos;
    private string _property;

    #endregion private (members)

    #region public (ctor)

    /// <summary>
    /// Initialisiert die Instanz der <see cref="PropertyParseHelper"/>-Klasse.
    /// </summary>
    /// <param name="pos">Start-Position im String.</param>
    /// <param name="property">Eigentliche Property.</param>
    public PropertyParseHelper(Int32 pos, string property)
    {
      // Pos is the start index of the property within the parsed string; neither value is checked
      // here.
      _pos = pos;
      _property = property;
    }

    #endregion public (ctor)

    #region public

    /// <summary>
    /// Getter - Start-Position im String.
    /// </summary>
    public Int32 Pos
    {
      get
      {
        return _pos;
      }
    }

    /// <summary>
    /// Getter - Eigentliche Property.
    /// </summary>
    public string Property
    {
      get
      {
        return _property;
      }
    }

    #endregion public
  }
}

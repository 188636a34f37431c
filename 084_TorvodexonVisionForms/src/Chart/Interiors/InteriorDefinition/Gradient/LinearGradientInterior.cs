using System;
using System.Drawing;
using System.Runtime.Serialization;

namespace Torvodex.onVision.Forms.Chart.Interiors.InteriorDefinition.Gradient
{
  /// <summary>
  /// Liniowe przejscie koloru
  /// </summary>
  [DataContract]
  [Serializable]
  public class LinearGradientInterior : GradientInterior
  {
    /// <summary>
    /// Tworzy nowa definicje gradientu
    /// </summary>
    /// <param name="colorTable">Mapa z kolorami </param>
    public LinearGradientInterior(Torvodex.onVision.Forms.Colors.IColorTable colorTable)
      : base(colorTable)
    {
    }

    internal LinearGradientInterior(Torvodex.onVision.Forms.Colors.IColorTable colorTable, Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition.IGradientInterior other)
      : base(colorTable, other)
    {
    }

    /// <summary>
    /// Tworzy pedzel dla zadanego ksztaltu z uwzglednieniem kat wypelnienia
    /// </summary>
    /// <param name="shapePath">Ksztalt dla ktorego tworzony jest pedzel</param>
    /// <returns>Pedzel stworzony dla zadanego ksztaltu</returns>
    public override Brush GetBrush(System.Drawing.Drawing2D.GraphicsPath shapePath)
    {
      // The brush is sized to the shape's bounds widened by one unit on each side. This keeps the
      // edge pixels inside the gradient, where they would otherwise tile or wrap.
      RectangleF boundary = shapePath.GetBounds();
      boundary.Inflate(1.0f, 1.0f);
      // Both end colours are placeholders. Setting InterpolationColors replaces them with the
      // multi-stop blend, and the gradient runs along Angle.
      return new System.Drawing.Drawing2D.LinearGradientBrush(boundary, Color.Transparent, Color.Transparent, Angle) { InterpolationColors = this.ColorBlend() };
    }
  }
}

namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting
{
  using System;
  using System.Runtime.Serialization;
  using Mementos;
  using Interfaces.Interiors;

  /// <summary>
  /// Zeigt an, dass der zugehörige Bereich nicht beschnitten wird.
  /// </summary>
  [Serializable]
  [DataContract]
  public class UnCut : Cutting
  {
    /// <summary>
    /// Ctor
    /// </summary>
    public UnCut()
    {      
    }

    /// <summary>
    /// Erzeugt einen unbeschnittenen Zustand aus einem anderen Beschnitt.
    /// </summary>
    /// <param name="other">Der zu übernehmende Beschnitt.</param>
    internal UnCut(Cutting other)
      : base(other)
    {
      // The copy keeps the base state taken from the other cutting but drops both cutting points,
      // since an uncut area has none.
      FirstCuttingPoint = CuttingPoints.CuttingPoint.Empty;
      SecondCuttingPoint = CuttingPoints.CuttingPoint.Empty;
    }

    /// <summary>
    /// Erzeugt eine tiefe Kopie dieses Objektes.
    /// </summary>
    /// <returns>
    /// Eine tiefe Kopie dieses Objektes.
    /// </returns>
    public override ICutting Clone()
    {
      // Clone returns AsNone() rather than copying fields, so the copy carries no cutting points
      // either.
      return AsNone();
    }

    /// <summary>
    /// Gibt den Beschnitt als <see cref="System.Drawing.Drawing2D.GraphicsPath"/> zurück.
    /// </summary>
    /// <param name="shapePath">Form, um die der Beschnitt zu erzeugen ist.</param>
    /// <returns>Der Beschnitt als <see cref="System.Drawing.Drawing2D.GraphicsPath"/>.</returns>
    public override System.Drawing.Drawing2D.GraphicsPath GetCuttingPath(
      System.Drawing.Drawing2D.GraphicsPath shapePath)
    {
      // No cutting is applied: the caller gets back the same path instance it passed in, not a new
      // one.
      return shapePath;
    }

    /// <summary>
    /// Diese Methode erstellt eine Kopie des Beschnitts als <see cref="Memento"/>.
    /// </summary>
    /// <returns>Eine Kopie des Beschnitt als <see cref="Memento"/></returns>
    public override Memento CreateMemento()
    {
      // Nothing beyond the base state needs restoring, so the shared empty memento is returned
      // instead of a new one.
      return EmptyMemento.Empty;
    }

    /// <summary>
    /// An uncut area has no state to restore from a memento.
    /// </summary>
    public override void SetMemento(Memento memento)
    {
    }

    /// <summary>
    /// Executes code only in debug mode.
    /// </summary>
    public override void DebugValidate()
    {
    }
  }
}

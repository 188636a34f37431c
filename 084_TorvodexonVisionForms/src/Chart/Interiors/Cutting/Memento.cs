namespace Torvodex.onVision.Forms.Chart.Interiors.Cutting
{
    /// <summary>The state of a cutting kept to restore it later.</summary>
    public abstract class Memento
    {
    }
}

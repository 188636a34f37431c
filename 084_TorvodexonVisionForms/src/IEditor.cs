namespace Torvodex.onVision.Forms
{
  /// <summary>The outcome of saving an editor.</summary>
  public enum EditorResult
  {
    OK,
    Cancel,
    Error
  }

  /// <summary>A control that edits an object inside the <see cref="EditorForm"/>.</summary>
  public interface IEditor
  {
    /// <summary>Saves the edited object; silent suppresses the editor's own messages.</summary>
    EditorResult Save(bool silent);

    /// <summary>Drops the changes.</summary>
    void Discard();

    /// <summary>Opens the editor's help.</summary>
    void OnHelp();
  }
}

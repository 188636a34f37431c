namespace AlnoLix.Tree
{
  /// <summary>
	/// This is the setting module for VisualFramework
  /// </summary>
  public partial class SettingID
  {
    /// <summary>
    /// This is the settings id class for VisualFramework
    /// </summary>
    public class VisualFramework
    {
      /// <summary>
      /// Private so the class is never instantiated; it currently declares no setting ids.
      /// </summary>
      private VisualFramework()
      {
			}
		}
	}
}

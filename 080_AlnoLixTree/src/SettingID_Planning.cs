namespace AlnoLix.Tree
{
  /// <summary>
	/// This is the setting module for Planning
  /// </summary>
  public partial class SettingID
  {
    /// <summary>
    /// This is the settings id class for Planning
    /// </summary>
    public class Planning
    {
      /// <summary>
      /// Private so the class is never instantiated; it currently declares no setting ids.
      /// </summary>
      private Planning()
      {
			}
		}
	}
}

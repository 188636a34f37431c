namespace AlnoLix.Tree
{
  /// <summary>
	/// This is the setting module for GlobalSecurity
  /// </summary>
  public partial class SettingID
  {
    /// <summary>
    /// This is the settings id class for GlobalSecurity
    /// </summary>
    public class GlobalSecurity
    {
      /// <summary>
      /// Private so the class is never instantiated; it currently declares no setting ids.
      /// </summary>
      private GlobalSecurity()
      {
			}
		}
	}
}

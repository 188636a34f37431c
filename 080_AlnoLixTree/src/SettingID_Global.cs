namespace AlnoLix.Tree
{
  /// <summary>
	/// This is the setting module for Global
  /// </summary>
  public partial class SettingID
  {
    /// <summary>
    /// This is the settings id class for Global
    /// </summary>
    public class Global
    {
      /// <summary>
      /// Private so the class is never instantiated; it currently declares no setting ids.
      /// </summary>
      private Global()
      {
			}
		}
	}
}

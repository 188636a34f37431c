namespace AlnoLix.Tree
{
  /// <summary>
	/// This is the setting module for Unknown
  /// </summary>
  public partial class SettingID
  {
    /// <summary>
    /// This is the settings id class for Unknown
    /// </summary>
    public class Unknown
    {
      /// <summary>
      /// Private so the class is never instantiated; it currently declares no setting ids.
      /// </summary>
      private Unknown()
      {
			}
		}
	}
}

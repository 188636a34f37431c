using System;

namespace AlnoLix.Tree
{
  /// <summary>
	/// This is the setting module for Project
  /// </summary>
  public partial class SettingID
  {
    /// <summary>
    /// This is the settings id class for Project
    /// </summary>
    public class Project
    {
      /// <summary>
      /// Private so the class is never instantiated; it only groups fixed setting ids for the
      /// Project module.
      /// </summary>
      private Project()
      {
      }
      
			/// <summary>
			/// Each Guid is a fixed key; changing one detaches it from values already saved under
			/// the old id.
			/// </summary>
			public readonly static Guid Project_CurrentLanguageOfPlain = new Guid("a4f618ae-b273-4788-8fa7-825af103c086");
			public readonly static Guid Project_CustomHierarchyUniqueNameStyle = new Guid("6d04d141-0eee-4107-85e8-df25e1b10617");
        
    }
	}
}

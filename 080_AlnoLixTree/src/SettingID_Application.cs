/*
 * Holds fixed Guid keys for the Application settings module as static readonly fields of a class
 * nested in the partial SettingID. The keys are parsed from their string literals when the nested
 * class is first initialized, and neither class can be instantiated.
 */
using System;

namespace AlnoLix.Tree
{
  /// <summary>
	/// This is the setting module for Application
  /// </summary>
  public partial class SettingID
  {
    /// <summary>
    /// Declared only in this part of SettingID; a second parameterless constructor in any other
    /// part would not compile.
    /// </summary>
    private SettingID()
		{
		}

    /// <summary>
    /// This is the settings id class for Application
    /// </summary>
    public class Application
    {
      private Application()
      {
      }
      
			public readonly static Guid Consolidation_Company = new Guid("aca022e0-d2c4-430e-aa35-cd3e981c365a");
			public readonly static Guid Consolidation_CompanyCurrency = new Guid("ad29b182-aa05-416b-9c08-efe328878448");
			public readonly static Guid Consolidation_Group = new Guid("910c5c9d-508f-481e-92cb-be53cfd5394b");
			public readonly static Guid Consolidation_GroupCurrency = new Guid("df80149c-0e75-451a-9a9e-758f7c429984");
			public readonly static Guid Consolidation_Module = new Guid("fb1bf5b2-36bf-4c1d-b95b-d7cbd5a4d2af");
			public readonly static Guid Consolidation_Period = new Guid("e4bec4ce-1824-4c20-baf7-38fdf4968a9e");
			public readonly static Guid Consolidation_Scenario = new Guid("3e209e29-263b-461c-88db-ba230400d989");
			public readonly static Guid Consolidation_Year = new Guid("34d37129-f462-4d21-adb3-9865a0beb0e3");
        
    }
	}
}

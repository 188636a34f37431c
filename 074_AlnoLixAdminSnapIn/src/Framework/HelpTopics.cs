// Missing from the tree: the snap-in's help topics that its forms open.
namespace AlnoLix.Admin.SnapIn
{
	public static class HelpTopics
	{
		public const string COSWizardRegistration = "COSWizardRegistration";
		public const string CommonObjectStoreProperties = "CommonObjectStoreProperties";
		public const string PrimaryConnectionStringMSSql = "PrimaryConnectionStringMSSql";
		public const string PrimaryConnectionStringOracle = "PrimaryConnectionStringOracle";
	}
}

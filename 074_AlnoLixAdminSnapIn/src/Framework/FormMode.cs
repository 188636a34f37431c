// Missing from the tree: the mode a snap-in form opens in. The registration list opens the
// registration form with Edit, the form itself tests for Modify: both name the one mode.
namespace AlnoLix.Admin.SnapIn
{
	public enum FormMode
	{
		Create,
		Modify,
		Edit = Modify
	}
}

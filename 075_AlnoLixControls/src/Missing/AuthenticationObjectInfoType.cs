// Missing from the tree: the kinds of authentication object that AuthenticationObjectInfo names
// (the account kinds NameFilterDataObject filters).
namespace AlnoLix.Controls
{
	internal enum AuthenticationObjectInfoType
	{
		ManualUser,
		WindowsUser,
		ManualGroup,
		WindowsGroup,
		Role
	}
}

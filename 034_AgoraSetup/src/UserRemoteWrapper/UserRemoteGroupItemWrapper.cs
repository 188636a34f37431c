/*
 * Adds nothing to GlobalisedWrapper; it declares no members of its own.
 */
namespace  Agora.Setup.UserRemoteWrapper
{
    using Agora.Engine;

    internal class UserRemoteGroupItemWrapper : GlobalisedWrapper
    {

    }
}

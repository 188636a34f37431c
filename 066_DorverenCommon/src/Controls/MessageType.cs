/*
 * Two message kinds; Error is zero, so it is the default value.
 */
namespace Dorveren.Common.Controls
{
    public enum MessageType
    {
        Error,
        Info
    }
}

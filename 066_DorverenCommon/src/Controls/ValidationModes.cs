/*
 * Names row validation scopes; MultipleRow, not None, is the zero default.
 */
namespace Dorveren.Common.Controls
{
    public enum ValidationModes
    {
        MultipleRow,
        SingleRow,
        None
    }
}

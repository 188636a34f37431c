/*
 * Basic or Advanced search mode; Basic, being zero, is the default.
 */
namespace Dorveren.Common.Controls
{
    public enum SearchModeEnum
    {
        Basic,
        Advanced
    }
}

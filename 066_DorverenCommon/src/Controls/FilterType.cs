/*
 * Names text-match and checkbox filter conditions; CONTAINS, value zero, is the default.
 */
namespace Dorveren.Common.Controls
{
    public enum FilterType
    {
        CONTAINS,
        EQUALS,
        DOESNOTEQUAL,
        STARTSWITH,
        DOESNOTSTARTWITH,
        ENDSWITH,
        DOESNOTENDWITH,
        DOESNOTCONTAIN,
        CHECKED,
        NOTCHECKED,
        BOTH
    }
}

/*
 * COM-visible enums that let COM callers choose a crash dump size and an authentication group
 * kind.
 */
using System.Runtime.InteropServices;

namespace TelteVo
{
    [ComVisible(true)]
    public enum DumpFileType
    {
        Mini = 0,
        Large = 1,
        Full = 2,
    }

    [ComVisible(true)]
    public enum EAuthenticationGroupType
    {

        BasicAuthentication,
        CustomAuthentication,
    }
}

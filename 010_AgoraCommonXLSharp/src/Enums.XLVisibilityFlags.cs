/*
 * Sheet visibility levels 0 to 2; Visible is the default value.
 */
namespace Agora.Common.XLSharp {
    public enum XLVisibilityFlags {
        Visible = 0,
        Hidden = 1,
        VeryHidden = 2,
    }
}

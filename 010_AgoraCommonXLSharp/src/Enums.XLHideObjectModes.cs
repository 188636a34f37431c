/*
 * Object hide modes 0 to 2; ShowAll is the default value.
 */
namespace Agora.Common.XLSharp {
    public enum XLHideObjectModes {
        ShowAll = 0x0000,
        ShowPlaceHolders = 0x0001,
        HideAll = 0x0002,
    }
}

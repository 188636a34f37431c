/*
 * Names the icon images to choose from; Blank, value zero, is the default.
 */
namespace Dorveren.Common.Controls
{
   public enum IconImageOption
    {
        Blank, 
        New, 
        Print, 
        Save, 
        Delete, 
        Discard,
        Refresh,
        Duplicate,
        Help
    }
}

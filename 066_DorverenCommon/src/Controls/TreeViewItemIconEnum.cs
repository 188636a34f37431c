/*
 * Names tree item icons; NoIcon, value zero, is the default.
 */
namespace Dorveren.Common.Controls
{
    public enum TreeViewItemIconEnum
    {
        NoIcon,
        FolderOpen,
        FolderClosed,
        EmptyNode,
        Bullet,
        Error,
        Trash
    }
}

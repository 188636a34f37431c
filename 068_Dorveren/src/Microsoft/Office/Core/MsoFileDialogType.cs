/*
 * Numbers the Office file dialog kinds; the type identifier makes this enum interchangeable with
 * the same-named enum elsewhere.
 */
namespace Microsoft.Office.Core {
    using System.Runtime.InteropServices;

    [TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoFileDialogType")]
    public enum MsoFileDialogType
    {
        /// <summary>
        /// Values start at 1, so a default zero matches no member.
        /// </summary>
        msoFileDialogOpen = 1,
        msoFileDialogSaveAs = 2,
        msoFileDialogFilePicker = 3,
        msoFileDialogFolderPicker = 4
    }
}

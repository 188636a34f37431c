/*
 * Declares the dispatch-only COM contract for print settings: resetting them to defaults, showing
 * a print dialog, and reading or writing the printer, output file, page range, copy count and page
 * selection options.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("05EF9D3D-D7CD-4B33-ACAC-41195D3CA18D")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IPrintSetup
    {
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        void RestoreDefaults();

        /// <summary>
        /// The dialog's outcome comes back as a bool for the caller to branch on.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        [System.Runtime.CompilerServices.MethodImplAttribute( System.Runtime.CompilerServices.MethodImplOptions.InternalCall|System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        bool ShowPrintDialog();

        // Print settings the program sets (the rest of the type library's members are not here).
        string Printer { get; set; }
        bool PrintToFile { get; set; }
        string PrintFileName { get; set; }
        /// <summary>
        /// PageFrom and PageTo are plain ints, and this declaration checks neither their order nor
        /// their range, so those bounds are left to the component.
        /// </summary>
        int PageFrom { get; set; }
        int PageTo { get; set; }
        int Copies { get; set; }
        bool SortPages { get; set; }
        /// <summary>
        /// OnlyEven and OnlyUneven are separate flags, and nothing here stops both from being set
        /// together.
        /// </summary>
        bool OnlyEven { get; set; }
        bool OnlyUneven { get; set; }
    }
}

/*
 * Declares a runtime-callable wrapper for a COM spreadsheet and report control. The class has no
 * managed bodies: every member is an extern stub that the runtime routes to the matching member of
 * the COM object created from the class Guid. Callers use it to read and write cells, size rows
 * and columns, load and save files, manage a color table, recalculate reports, drive actions and
 * commands, print, and open a family of typed dialog objects. Events come back through the
 * IAdaptEvents source interface. All state lives in the COM object, so any required order of calls
 * is enforced there, not by this wrapper.
 */
namespace Torvodex.onVision.InteropSpreadsheet
 {
    /// <summary>
    /// ComImport with the Guid lets `new SpreadsheetClass()` create the COM object by that class id
    /// instead of running managed construction. The TypeLibType flags record that the type library
    /// marks the class as creatable, licensed and a control. ComSourceInterfaces takes a
    /// null-separated list of event interface names, and the trailing \0 ends a list of one.
    /// ClassInterfaceType.None means no class interface is generated, so calls reach the object
    /// only through IAdapt, Spreadsheet and IAdaptEvents_Event, which the class implements.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibType(((short)(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate | System.Runtime.InteropServices.TypeLibTypeFlags.FLicensed | System.Runtime.InteropServices.TypeLibTypeFlags.FControl)))]
    [System.Runtime.InteropServices.ComSourceInterfaces("Torvodex.onVision.InteropSpreadsheet.IAdaptEvents\0")]
    [System.Runtime.InteropServices.Guid("5C2078FA-CCBC-4D75-8E9E-BC94F28F9EEA")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class SpreadsheetClass : Torvodex.onVision.InteropSpreadsheet.IAdapt, Torvodex.onVision.InteropSpreadsheet.Spreadsheet, Torvodex.onVision.InteropSpreadsheet.IAdaptEvents_Event 
    {
        
        /// <summary>
        /// Every member below follows this pattern. InternalCall means the runtime supplies the
        /// call into COM. PreserveSig keeps the signature as declared rather than rewriting it into
        /// an HRESULT-returning form. The DispId must equal the id the COM server reports for
        /// late-bound IDispatch calls, so changing it breaks those calls. FHidden only hides the
        /// member when the type library is browsed; it can still be called. This method returns a
        /// plain IDispatch object, so its members are reached late bound (dynamic or reflection).
        /// If Item is omitted, C# passes Type.Missing, which marshals as a "parameter not found"
        /// VARIANT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131077)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern object Worksheets([System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object Item);
        
        /// <summary>
        /// Unlike Worksheets, the pointer is marshaled as a typed interface and wrapped as
        /// DialogZoom, so calls on it are early bound. Its DispId belongs to the 131077–131086
        /// block, which this file fills in steps of one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131078)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogZoom DialogZoom();
        
        /// <summary>
        /// Not hidden, so it shows when the type library is browsed. The int page count comes
        /// straight back as the return value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131079)]
        public virtual extern int GetPrintPageCount();
        
        /// <summary>
        /// Action is an int code that the COM object interprets; the wrapper passes any value
        /// through unchecked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131080)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void ClosePrintPreview(int Action);
        
        /// <summary>
        /// Four positional bools. With no MarshalAs, COM interop sends each as a VARIANT_BOOL (true
        /// becomes -1, false 0), so only the order of arguments tells them apart.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131081)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void RemoveToolBarButtonGroups(bool bInsertVisible, bool bPagesVisible, bool bPageLayoutVisible, bool bPrintButtonVisible);
        
        /// <summary>
        /// Both values cross as 32-bit integers by value. lpSession is declared int and Id uint, so
        /// a caller holding a uint Id needs no cast, but the session value must already fit in an
        /// int.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131082)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void SetSession(int lpSession, uint Id);
        
        /// <summary>
        /// Returns an unsigned 32-bit id, declared uint rather than int, so values above
        /// int.MaxValue arrive without sign wrap.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131083)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern uint GetEngineID();
        
        /// <summary>
        /// The id is returned as a single byte, so only values 0–255 can come back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131084)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern byte GetPageID();
        
        /// <summary>
        /// The marshaler sends variableName as a newly allocated BSTR and frees it after the call.
        /// It turns the returned BSTR into a managed string and frees the native copy, so the
        /// caller owns nothing native afterwards.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131085)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern string GetReportVariableValue([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string variableName);
        
        /// <summary>
        /// Takes a name of the same form as GetReportVariableValue plus the new Value, both as
        /// BSTRs. It returns nothing, so success can only be checked by reading the value back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131086)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void SetReportVariableValue([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string variableName, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Value);
        
        /// <summary>
        /// First of the hidden dialog accessors with DispIds 65537–65547, each one higher than the
        /// last. Each returns its own interface type rather than a shared one, so their members are
        /// early bound.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65537)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogSheet DialogSheet();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogRows interface wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65538)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogRows DialogRows();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogColumns interface wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65539)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogColumns DialogColumns();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogCells interface wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65540)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogCells DialogCells();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogInsertCells interface wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65541)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogInsertCells DialogInsertCells();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogInsertFunction interface wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65542)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogInsertFunction DialogInsertFunction();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogInsertNote interface wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65543)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogInsertNote DialogInsertNote();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogAutoFill interface wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65544)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogAutoFill DialogAutoFill();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogAutoFormat interface wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65545)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogAutoFormat DialogAutoFormat();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogDeleteCells interface wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65546)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogDeleteCells DialogDeleteCells();
        
        /// <summary>
        /// Same marshaling as DialogSheet; the result is a DialogDeleteContents interface wrapper,
        /// and it closes the 65537–65547 block.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65547)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.DialogDeleteContents DialogDeleteContents();
        
        /// <summary>
        /// IndexOrName is a VARIANT, so either a number or a string can be passed, and the COM
        /// object decides how to read it. If it is omitted, Type.Missing is sent, as in Worksheets.
        /// The result is a typed Styles wrapper, and the member is not hidden.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(65548)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.Styles Styles([System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object IndexOrName);
        
        /// <summary>
        /// Arguments go column first, then row: SetCell(2, 5, "x") sends Column 2 and Row 5, which
        /// is the reverse of the usual "row, column" habit. Value goes as a BSTR. The bool result
        /// arrives as a VARIANT_BOOL converted to a .NET bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        public virtual extern bool SetCell(int Column, int Row, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Value);
        
        /// <summary>
        /// Uses the same column-then-row order as SetCell. The returned BSTR becomes a managed
        /// string and the native copy is freed by the marshaler.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(8)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string GetCell(int Column, int Row);
        
        /// <summary>
        /// Column index and Width are plain ints. The COM object decides the unit of Width, and the
        /// bool reports its result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(9)]
        public virtual extern bool SetColumnWidth(int Column, int Width);
        
        /// <summary>
        /// The row counterpart of SetColumnWidth: row index first, then Height as an int.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(10)]
        public virtual extern bool SetRowHeight(int Row, int Height);
        
        /// <summary>
        /// Hidden. It sends the row index and a BSTR title and returns a VARIANT_BOOL as bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(11)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern bool SetRowTitle(int Row, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Title);
        
        /// <summary>
        /// Hidden. It is the column counterpart of SetRowTitle, with the same argument shapes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(12)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern bool SetColumnTitle(int Column, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Title);
        
        /// <summary>
        /// The four bounds go positionally as Left, Top, Right, Bottom. For example, GetRange(1, 2,
        /// 3, 4) sends Left 1, Top 2, Right 3, Bottom 4. The result is a bare IDispatch object, so
        /// its members must be reached late bound.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(13)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object GetRange(int Left, int Top, int Right, int Bottom);
        
        /// <summary>
        /// FileFormat is an int code passed through unchecked. FileName goes as a BSTR, and the
        /// bool reports the outcome.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern bool Save([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, int FileFormat);
        
        /// <summary>
        /// Mirrors Save with the same FileName and FileFormat shapes. To reopen a file, the caller
        /// passes a FileFormat code that the COM object accepts.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(15)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern bool Load([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, int FileFormat);
        
        /// <summary>
        /// Returns the AdaptOlap interface as an early-bound wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(16)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern Torvodex.onVision.InteropSpreadsheet.AdaptOlap GetOlap();
        
        /// <summary>
        /// Hidden. It toggles with a single VARIANT_BOOL and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void ShowFormatBar(bool Show);
        
        /// <summary>
        /// Hidden. It has the same shape as ShowFormatBar. EnableEditBar is a separate member with
        /// its own DispId.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void ShowEditBar(bool Show);
        
        /// <summary>
        /// Not hidden and takes no arguments. The bool result is the only success signal, because
        /// PreserveSig suppresses exception conversion.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(19)]
        public virtual extern bool PrintPreview();
        
        /// <summary>
        /// Hidden. It has the same shape as ShowFormatBar.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void ShowDrawingBar(bool Show);
        
        /// <summary>
        /// Hidden. It has the same shape as ShowFormatBar.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void ShowObjectBar(bool Show);
        
        /// <summary>
        /// Definition goes as a BSTR and DesignMode as a VARIANT_BOOL. The optional third VARIANT
        /// sends Type.Missing when left out. The result comes back as a managed string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string PickListManager([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string Definition, bool DesignMode, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object bReturnOldFashionedDefinition);
        
        /// <summary>
        /// Uses the same column-then-row order as SetCell and returns a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual extern bool DoActionInCell(int Column, int Row);
        
        /// <summary>
        /// ReportName goes as a BSTR. Unlike most neighbors, it returns nothing, so no success
        /// value comes back here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        public virtual extern void JumpToReport([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string ReportName);
        
        /// <summary>
        /// Both flags are optional VARIANTs. Omitting either sends Type.Missing, so the COM object
        /// can tell "not given" apart from an explicit false.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        public virtual extern bool RecalcReport([System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object PreserveDrillState, [System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object RecalcListViews);
        
        /// <summary>
        /// Hidden. It takes a single VARIANT_BOOL and is distinct from ShowEditBar, which has a
        /// different DispId.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(106)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void EnableEditBar(bool fEnable);
        
        /// <summary>
        /// The flag is declared int, not bool, so it crosses as a 32-bit integer and the caller
        /// chooses the number sent.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(109)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void ShowInfoMessagesFormatStore(int fShowMessage);
        
        /// <summary>
        /// The color is a uint carrying an OLE_COLOR. ComAliasName only records the type library
        /// alias. For a plain RGB color the low bytes are red, green, blue from the bottom up, so
        /// pure red (255, 0, 0) is 0x000000FF, that is 255.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(110)]
        public virtual extern void SetColorTableColor(int Index, [System.Runtime.InteropServices.ComAliasName("stdole.OLE_COLOR")] uint Color);
        
        /// <summary>
        /// Counterpart of SetColorTableColor. It returns the entry at Index as the same uint
        /// OLE_COLOR layout.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(111)]
        [return: System.Runtime.InteropServices.ComAliasName("stdole.OLE_COLOR")]
        public virtual extern uint GetColorTableColor(int Index);
        
        /// <summary>
        /// FileName goes as a BSTR, and the bool reports whether the color table was imported.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(112)]
        public virtual extern bool ImportColorTable([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);
        
        /// <summary>
        /// Counterpart of ImportColorTable, with the same shapes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(113)]
        public virtual extern bool ExportColorTable([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);
        
        /// <summary>
        /// Hidden. It takes no arguments and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(118)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void DestroyReport();
        
        /// <summary>
        /// newValues is a required VARIANT with no Optional attribute, so the caller must pass
        /// something. Scalars and arrays are packed into the VARIANT by the standard interop rules.
        /// The returned BSTR becomes a managed string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(120)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern string ExecuteWriteBack([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object newValues);
        
        /// <summary>
        /// Takes 15 positional arguments: eight BSTR strings, then six ints, then a double.
        /// iClientTimeShift is a double despite its prefix, so fractional values survive. Swapping
        /// any two strings still compiles, so argument order must be checked by hand.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(121)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void SetNewIntlSettings([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sDecimal, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sTime, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sList, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sThousand, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sShortDate, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sLanguage, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sCurrency, int bLzero, int bTLzero, int iDigits, int iCurrency, int iTime, int iMeasure, double iClientTimeShift);
        
        /// <summary>
        /// The handle is declared int, so it crosses as a 32-bit value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(123)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void SetMainWnd(int hWnd);
        
        /// <summary>
        /// FolderGuid is a string rather than a Guid, so the caller formats it. ShowWizard goes as
        /// a VARIANT_BOOL.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(126)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern bool PrintFolder([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FolderGuid, bool ShowWizard);
        
        /// <summary>
        /// Hidden. It takes no arguments. Its name pairs it with ExecuteWriteBack, but nothing here
        /// enforces calling them in that order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(129)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void RecalcReportAfterWriteback();
        
        /// <summary>
        /// Hidden. It takes no arguments and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(130)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void ShowSplasher();
        
        /// <summary>
        /// Returns a BSTR and writes an int through piToken. ExecuteAction and FinishAction each
        /// take an int token as their first argument. C# requires an out variable at the call site,
        /// and the value is filled in by the COM call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(131)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern string StartAction([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string strSourceObject, int lColumn, int lRow, int iTrigger, out int piToken);
        
        /// <summary>
        /// Takes an int token and an index, both passed by value, and returns a BSTR as a managed
        /// string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(132)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern string ExecuteAction(int iToken, int iIndex);
        
        /// <summary>
        /// Takes an int token plus a BSTR sParams and returns a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(133)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern string FinishAction(int iToken, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sParams);
        
        /// <summary>
        /// Four ints in order: drag column, drag row, drop column, drop row. They follow the
        /// column-then-row pattern of SetCell twice.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(134)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern string ExecuteDragDropAction(int lDragColumn, int lDrawRow, int lDropColumn, int lDropRow);
        
        /// <summary>
        /// Hidden. sName goes as a BSTR, and nothing is returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(135)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void SelectReportObject([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sName);
        
        /// <summary>
        /// psOutputData is an out BSTR. The marshaler converts it to a managed string and frees the
        /// native copy. The bool result accompanies it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(136)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern bool ExportReport(int iFormat, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] out string psOutputData);
        
        /// <summary>
        /// Hidden. The single int crosses unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(137)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void SetOpenDialogParameters(int lActionParameters);
        
        /// <summary>
        /// Hidden. It passes a command number and returns a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(138)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern bool HandleCommand(int lCommand);
        
        /// <summary>
        /// Six out values come back. pbCheck is an int while the other flags are bools, and each of
        /// enable, check and text has a matching *_changed flag. The caller must declare all six
        /// out variables.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(139)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void UpdateCommand(int lCommand, out bool pbEnable, out int pbCheck, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] out string psText, out bool pbEnable_changed, out bool pbCheck_changed, out bool pbText_changed);
        
        /// <summary>
        /// Uses the same column-then-row order as SetCell, followed by a BSTR FileName. It returns
        /// nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(((System.Runtime.CompilerServices.MethodImplOptions.InternalCall | System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)))]
        [System.Runtime.InteropServices.DispIdAttribute(142)]
        [System.Runtime.InteropServices.TypeLibFunc(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern void RenderSparklineToFile(int Column, int Row, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);
    }
}

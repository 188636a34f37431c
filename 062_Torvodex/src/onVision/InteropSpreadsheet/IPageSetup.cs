/*
 * Declares a COM dispatch interface for a page's print setup. It can show the setup dialog, set
 * scaling, and read or write orientation, paper, margins, centering, header and footer text, grid
 * lines, and print ranges and titles.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Torvodex.onVision.InteropSpreadsheet;

[Guid("A352F05E-91F5-4BB6-AD5C-F8DA2F232D7E")]
[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
[ComImport]
public interface IPageSetup
{
	[DispId(42)]
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	bool ShowPageDialog();

	/// <summary>
	/// SetScale takes a short mode and an int factor, the same types that ScaleMode and ScaleFactor
	/// read back as. Neither of those two properties has a setter.
	/// </summary>
	[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
	[DispId(43)]
	void SetScale(short nMode, int nScaleFactor);
	// Page settings the program reads and writes (the rest of the type library's members are not here).
	short Orientation { get; set; }
	short PaperSize { get; set; }
	int DefaultSource { get; set; }
	float LeftMargin { get; set; }
	float RightMargin { get; set; }
	float TopMargin { get; set; }
	float BottomMargin { get; set; }
	float HeaderMargin { get; set; }
	float FooterMargin { get; set; }
	bool CenterHorizontally { get; set; }
	bool CenterVertically { get; set; }
	string Header { get; set; }
	string Footer { get; set; }
	bool PrintHeaderLine { get; set; }
	bool PrintFooterLine { get; set; }
	bool PrintGridLines { get; set; }
	string PrintRange { get; set; }
	string PrintTitleRows { get; set; }
	string PrintTitleColumns { get; set; }
	bool PrintRowTitle { get; set; }
	bool PrintColumnTitle { get; set; }
	bool PrintRowTitleFirstPageOnly { get; set; }
	bool PrintColumnTitleFirstPageOnly { get; set; }
	short ScaleMode { get; }
	int ScaleFactor { get; }
}

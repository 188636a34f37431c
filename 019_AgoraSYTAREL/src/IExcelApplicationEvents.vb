Option Explicit On
Option Strict On
''' <summary>
''' This is an IDispatch-only event interface, so Excel calls each handler by its DispId. Each
''' DispId must match the Excel event it stands for. Method names and their order do not affect the
''' binding.
''' </summary>
<System.Runtime.InteropServices.Guid("00024413-0000-0000-C000-000000000046"), System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface IExcelApplicationEvents

	<System.Runtime.InteropServices.DispId(1565)> _
	Sub NewWorkbook(ByVal Wb As Excel.Workbook)

	''' <summary>
	''' sh is typed Object because the activated sheet can be a worksheet or a chart sheet, so a
	''' handler must test its type before casting it.
	''' </summary>
	<System.Runtime.InteropServices.DispId(1561)> _
	Sub SheetActivate(ByVal sh As Object)

	''' <summary>
	''' Setting Cancel to True stops Excel's own double-click action, such as entering edit mode in
	''' the clicked cell.
	''' </summary>
	<System.Runtime.InteropServices.DispId(1559)> _
	Sub SheetBeforeDoubleClick(ByVal sh As Object, ByVal Target As Excel.Range, ByRef Cancel As Boolean)

	''' <summary>
	''' Setting Cancel to True keeps Excel from showing the shortcut menu it would otherwise open at
	''' Target.
	''' </summary>
	<System.Runtime.InteropServices.DispId(1560)> _
	Sub SheetBeforeRightClick(ByVal sh As Object, ByVal Target As Excel.Range, ByRef Cancel As Boolean)

	<System.Runtime.InteropServices.DispId(1563)> _
	Sub SheetCalculate(ByVal sh As Object)

	''' <summary>
	''' Target can span many cells at once, for example after a paste or a fill, so a handler should
	''' not assume a single cell.
	''' </summary>
	<System.Runtime.InteropServices.DispId(1564)> _
	Sub SheetChange(ByVal sh As Object, ByVal Target As Excel.Range)

	<System.Runtime.InteropServices.DispId(1562)> _
	Sub SheetDeactivate(ByVal sh As Object)

	<System.Runtime.InteropServices.DispId(1854)> _
	Sub SheetFollowHyperlink(ByVal sh As Object, ByVal Target As Excel.Hyperlink)

	<System.Runtime.InteropServices.DispId(2157)> _
	Sub SheetPivotTableUpdate(ByVal sh As Object, ByVal Target As Excel.PivotTable)

	<System.Runtime.InteropServices.DispId(1558)> _
	Sub SheetSelectionChange(ByVal sh As Object, ByVal Target As Excel.Range)

	''' <summary>
	''' Both the workbook and the window are passed because one workbook can have several windows
	''' open.
	''' </summary>
	<System.Runtime.InteropServices.DispId(1556)> _
	Sub WindowActivate(ByVal Wb As Excel.Workbook, ByVal Wn As Excel.Window)

	<System.Runtime.InteropServices.DispId(1557)> _
	Sub WindowDeactivate(ByVal Wb As Excel.Workbook, ByVal Wn As Excel.Window)

	<System.Runtime.InteropServices.DispId(1554)> _
	Sub WindowResize(ByVal Wb As Excel.Workbook, ByVal Wn As Excel.Window)

	<System.Runtime.InteropServices.DispId(1568)> _
	Sub WorkbookActivate(ByVal Wb As Excel.Workbook)

	''' <summary>
	''' Wb is the add-in workbook being installed, not the workbook that happens to be active.
	''' </summary>
	<System.Runtime.InteropServices.DispId(1574)> _
	Sub WorkbookAddinInstall(ByVal Wb As Excel.Workbook)

	<System.Runtime.InteropServices.DispId(1575)> _
	Sub WorkbookAddinUninstall(ByVal Wb As Excel.Workbook)

	''' <summary>
	''' Cancel is ByRef in the Before events so a handler can set it to stop Excel's action.
	''' </summary>
	<System.Runtime.InteropServices.DispId(1570)> _
	Sub WorkbookBeforeClose(ByVal Wb As Excel.Workbook, ByRef Cancel As Boolean)

	<System.Runtime.InteropServices.DispId(1572)> _
	Sub WorkbookBeforePrint(ByVal Wb As Excel.Workbook, ByRef Cancel As Boolean)

	''' <summary>
	''' SaveAsUI is passed by value and only reports whether the Save As dialog will appear;
	''' changing it inside a handler has no effect on Excel.
	''' </summary>
	<System.Runtime.InteropServices.DispId(1571)> _
	Sub WorkbookBeforeSave(ByVal Wb As Excel.Workbook, ByVal SaveAsUI As Boolean, ByRef Cancel As Boolean)

	<System.Runtime.InteropServices.DispId(1569)> _
	Sub WorkbookDeactivate(ByVal Wb As Excel.Workbook)

	<System.Runtime.InteropServices.DispId(1573)> _
	Sub WorkbookNewSheet(ByVal Wb As Excel.Workbook, ByVal sh As Object)

	<System.Runtime.InteropServices.DispId(1567)> _
	Sub WorkbookOpen(ByVal Wb As Excel.Workbook)

	''' <summary>
	''' A DispId that matches no event Excel raises is simply never called, so a wrong number fails
	''' silently rather than with an error.
	''' </summary>
	<System.Runtime.InteropServices.DispId(2160)> _
	Sub WorkbookPivotTableCloseConnection(ByVal Wb As Excel.Workbook, ByVal Target As Excel.PivotTable)

	<System.Runtime.InteropServices.DispId(2161)> _
	Sub WorkbookPivotTableOpenConnection(ByVal Wb As Excel.Workbook, ByVal Target As Excel.PivotTable)

End Interface

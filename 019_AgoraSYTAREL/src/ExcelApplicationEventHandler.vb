' Attaches this object to a running Excel application as a sink for its application-level events,
' using a COM connection point instead of a .NET event handler. SetupConnection must run before
' any event reaches this class; RemoveConnection, or Dispose, detaches it again. _Cookie holds the
' shared state: nonzero while attached and zero otherwise, and both methods test it. Of the
' handlers, only WorkbookBeforeClose and WorkbookBeforeSave do anything: they pass their arguments
' on to hooks on SytarelMain.oExcel. Every other handler leaves its ByRef Cancel unassigned, so
' Excel goes on with its own action.
Option Explicit On 
Option Strict On

Public Class ExcelApplicationEventHandler
    Implements IExcelApplicationEvents
    Implements IDisposable

    ''' <summary>
    ''' Kept so that RemoveConnection can unadvise on the same connection point that SetupConnection
    ''' advised.
    ''' </summary>
    Private _oConnectionPoint As System.Runtime.InteropServices.ComTypes.IConnectionPoint
    ''' <summary>
    ''' Filled by Advise; the value zero is read as "no sink attached", which guards both setup and
    ''' removal.
    ''' </summary>
    Private _Cookie As Integer

    ''' <summary>
    ''' Calling this while already attached does nothing, so the sink is never advised twice, which
    ''' would make Excel call each handler twice per event.
    ''' </summary>
    Public Sub SetupConnection(ByVal Application As Excel.Application)
        ' If the cast or either COM call throws, _Cookie is still zero, so a later call starts
        ' again from the cast.
        If _Cookie = 0 Then
            'Si Excel Type surface : Excel.AppEvents_Event
            'Sa GUID est : {00024413-0000-0000-C000-000000000046} 
            Dim oid As Guid = New Guid("{00024413-0000-0000-C000-000000000046}")
            'récupérer une référence du serveur de connexions IConnectionPointContainer 
            Dim cpc As System.Runtime.InteropServices.ComTypes.IConnectionPointContainer = DirectCast(Application, System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)

            'Récupérer une référence du connexion IConnectionPoint avec le Excel.AppEvent 
            cpc.FindConnectionPoint(oid, _oConnectionPoint)

            'Ajouter une inscription pour Excel.AppEvent 
            _oConnectionPoint.Advise(Me, _Cookie) 'attach the SINK
        End If
    End Sub

    ''' <summary>
    ''' Detaches the sink so Excel stops calling the handlers; with _Cookie zero, a second call does
    ''' nothing and never touches the cleared connection point.
    ''' </summary>
    Public Sub RemoveConnection()
        If _Cookie <> 0 Then

            ' Unadvise needs the exact cookie Advise returned, so it runs before the fields are
            ' cleared.
            _oConnectionPoint.Unadvise(_Cookie)
            _oConnectionPoint = Nothing
            _Cookie = 0 'catch fire next time you try to set this connection up
        End If
    End Sub

    ''' <summary>
    ''' Cleanup is only the detach; calling Dispose more than once does nothing after the first
    ''' time, because RemoveConnection checks _Cookie.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Me.RemoveConnection()
    End Sub

    ''' <summary>
    ''' Excel invokes sink methods by dispatch id, not by name, so each DispId must match its
    ''' event's id; a wrong number would send the event to another method or to none.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1565)> Public Sub NewWorkbook(ByVal Wb As Excel.Workbook) Implements IExcelApplicationEvents.NewWorkbook
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1558)> Public Sub SheetSelectionChange(ByVal sh As Object, ByVal Target As Excel.Range) Implements IExcelApplicationEvents.SheetSelectionChange
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    ''' <summary>
    ''' Cancel is never set here, so Excel carries on with its own double-click action on the cell.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1559)> Public Sub SheetBeforeDoubleClick(ByVal sh As Object, ByVal Target As Excel.Range, ByRef Cancel As Boolean) Implements IExcelApplicationEvents.SheetBeforeDoubleClick
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    ''' <summary>
    ''' Cancel is left unassigned, so Excel's own right-click menu still appears.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1560)> Public Sub SheetBeforeRightClick(ByVal sh As Object, ByVal Target As Excel.Range, ByRef Cancel As Boolean) Implements IExcelApplicationEvents.SheetBeforeRightClick
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1561)> Public Sub SheetActivate(ByVal sh As Object) Implements IExcelApplicationEvents.SheetActivate
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1562)> Public Sub SheetDeactivate(ByVal sh As Object) Implements IExcelApplicationEvents.SheetDeactivate
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1563)> Public Sub SheetCalculate(ByVal sh As Object) Implements IExcelApplicationEvents.SheetCalculate
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    ''' <summary>
    ''' Target is the range whose contents changed; sh is passed as Object because it can be any
    ''' sheet type.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1564)> Public Sub SheetChange(ByVal sh As Object, ByVal Target As Excel.Range) Implements IExcelApplicationEvents.SheetChange
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1567)> Public Sub WorkbookOpen(ByVal Wb As Excel.Workbook) Implements IExcelApplicationEvents.WorkbookOpen
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1568)> Public Sub WorkbookActivate(ByVal Wb As Excel.Workbook) Implements IExcelApplicationEvents.WorkbookActivate
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1569)> Public Sub WorkbookDeactivate(ByVal Wb As Excel.Workbook) Implements IExcelApplicationEvents.WorkbookDeactivate
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    ''' <summary>
    ''' Setting Cancel to True stops Excel closing the workbook; that choice is left to
    ''' SytarelMain.oExcel.HookWorkbookBeforeClose.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1570)> Public Sub WorkbookBeforeClose(ByVal Wb As Excel.Workbook, ByRef Cancel As Boolean) Implements IExcelApplicationEvents.WorkbookBeforeClose
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
        ' Cancel goes through ByRef, so whatever the hook sets reaches Excel when this handler
        ' returns.
        Agora.SYTAREL.SytarelMain.oExcel.HookWorkbookBeforeClose(Wb, Cancel)
    End Sub
    <System.Runtime.InteropServices.DispId(1571)> Public Sub WorkbookBeforeSave(ByVal Wb As Excel.Workbook, ByVal SaveAsUI As Boolean, ByRef Cancel As Boolean) Implements IExcelApplicationEvents.WorkbookBeforeSave
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
        ' The hook receives SaveAsUI, which tells whether Excel will show its Save As dialog,
        ' along with Cancel, so it can veto the save.
        Agora.SYTAREL.SytarelMain.oExcel.HookWorkbookBeforeSave(Wb, SaveAsUI, Cancel)
    End Sub
    ''' <summary>
    ''' No code here assigns Cancel, so printing goes ahead as far as this handler is concerned.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1572)> Public Sub WorkbookBeforePrint(ByVal Wb As Excel.Workbook, ByRef Cancel As Boolean) Implements IExcelApplicationEvents.WorkbookBeforePrint
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1573)> Public Sub WorkbookNewSheet(ByVal Wb As Excel.Workbook, ByVal sh As Object) Implements IExcelApplicationEvents.WorkbookNewSheet
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1574)> Public Sub WorkbookAddinInstall(ByVal Wb As Excel.Workbook) Implements IExcelApplicationEvents.WorkbookAddinInstall
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1575)> Public Sub WorkbookAddinUninstall(ByVal Wb As Excel.Workbook) Implements IExcelApplicationEvents.WorkbookAddinUninstall
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    ''' <summary>
    ''' Wn is the window being resized and Wb the workbook shown in it.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1554)> Public Sub WindowResize(ByVal Wb As Excel.Workbook, ByVal Wn As Excel.Window) Implements IExcelApplicationEvents.WindowResize
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1556)> Public Sub WindowActivate(ByVal Wb As Excel.Workbook, ByVal Wn As Excel.Window) Implements IExcelApplicationEvents.WindowActivate
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    <System.Runtime.InteropServices.DispId(1557)> Public Sub WindowDeactivate(ByVal Wb As Excel.Workbook, ByVal Wn As Excel.Window) Implements IExcelApplicationEvents.WindowDeactivate
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub

    ' Excel 2002 seulement 
    <System.Runtime.InteropServices.DispId(1854)> Public Sub SheetFollowHyperlink(ByVal sh As Object, ByVal Target As Excel.Hyperlink) Implements IExcelApplicationEvents.SheetFollowHyperlink
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    ' Excel 2003 only 
    <System.Runtime.InteropServices.DispId(2157)> Public Sub SheetPivotTableUpdate(ByVal sh As Object, ByVal Target As Excel.PivotTable) Implements IExcelApplicationEvents.SheetPivotTableUpdate
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    ''' <summary>
    ''' Has no Cancel argument, so this handler cannot stop the pivot table's connection from
    ''' closing.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(2160)> Public Sub WorkbookPivotTableCloseConnection(ByVal Wb As Excel.Workbook, ByVal Target As Excel.PivotTable) Implements IExcelApplicationEvents.WorkbookPivotTableCloseConnection
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
    ''' <summary>
    ''' Called when the pivot table's connection opens; like the close event, it offers no way to
    ''' cancel.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(2161)> Public Sub WorkbookPivotTableOpenConnection(ByVal Wb As Excel.Workbook, ByVal Target As Excel.PivotTable) Implements IExcelApplicationEvents.WorkbookPivotTableOpenConnection
        If (Agora.SYTAREL.SytarelMain.oNeedle.Debug.DeveloperFile.IsDebugMode) Then
            ' do nothing
        End If
    End Sub
End Class

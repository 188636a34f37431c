' Attaches to or starts one Excel instance, finds the add-in and installs or connects it when
' needed, and moves tagged workbooks between Excel and the database. A workbook counts as one of
' this program's only when it carries the GvbmBookGuid custom document property. Workbook images
' travel as compressed byte arrays: CreateNewWorkbook and EnsureWorkbookIsOpen decompress an image
' to a temp file, while the save timer and the before-close hook copy the saved file, compress it
' and store it through each connection. Transfer walks the database's worksheet list, matches each
' sheet by code name and has TransferHelper run the add-in macro for it. Application, AddIn,
' ComAddIn, AddInStatus and _openedfiles are shared state, so LogOn, InitialiseExcel or
' IsLoggedOnAddinWhenConsoleInitialises must set Application before the workbook methods run.
' Finish then closes tracked workbooks, restores forced add-in settings and releases Excel.
Imports Xceed

Public Class ExcelHandler

#Region "Declarations"

    ''' <summary>
    ''' Holds the custom document property name that marks a workbook as belonging to the database;
    ''' workbooks without it are ignored by both workbook hooks.
    ''' </summary>
    Structure BudgetWorkbookDocumentProperty
        ''' <summary>
        ''' Read by HookWorkbookBeforeSave and EnsureWorkbookIsOpen through this constant, while
        ''' HookWorkbookBeforeClose repeats the same literal, so a rename has to change both places.
        ''' </summary>
        Public Const WorkbookGuid As String = "GvbmBookGuid"
        ''' <summary>
        ''' A Visual Basic Structure must declare at least one instance field, and this one meets
        ''' that rule.
        ''' </summary>
        Private Unused As Boolean
    End Structure

    ''' <summary>
    ''' Receives the result of Connection.SaveFileToDatabase on each successful
    ''' SaveWorkbookToDatabaseSingle, so it holds the result of the most recent save.
    ''' </summary>
    Private EnumeratorItem As VbmBudgetFileItemHelperWorkbook

#End Region 'Declarations

#Region "Application"

    ''' <summary>
    ''' Nothing until EnsureExistsExcelApplication or IsLoggedOnAddinWhenConsoleInitialises sets it;
    ''' FinishExcel releases it and sets it back to Nothing.
    ''' </summary>
    Public Application As Excel.Application

    ''' <summary>
    ''' Builds the compressed bytes of an empty workbook by adding a workbook through the global
    ''' oExcel object, saving it to a uniquely named file in the temp subfolder, reading it back and
    ''' deleting the file.
    ''' </summary>
    Public Function GetBlankWorkbook() As Byte()
        Dim TempFile As String
        Dim ReturnBytes() As Byte
        ' GetTempFileName creates a zero-byte file and returns its path; only the file name is
        ' kept, so the workbook gets a unique name inside the subfolder.
        Dim TempTypeName As String = IO.Path.GetFileName(IO.Path.GetTempFileName)
        Dim TempTypeFolder As String = IO.Path.GetTempPath & "Renverex\"
        TempFile = TempTypeFolder & TempTypeName

        Dim templateWorkbook As Excel.Workbook = oExcel.Application.Workbooks.Add
        ' The workbook is saved before Close so its contents are on disk to be read back as bytes,
        ' and Close leaves nothing of it open in Excel.
        templateWorkbook.SaveAs(TempFile, , , , , , Excel.XlSaveAsAccessMode.xlNoChange, True, , , )
        templateWorkbook.Close()

        ' Compressed so the result has the same form as the stored images that CreateNewWorkbook
        ' and EnsureWorkbookIsOpen decompress.
        ReturnBytes = Compression.QuickCompression.Compress(oNeedle.FileToByteArray(TempFile))
        IO.File.Delete(TempFile)

        Return ReturnBytes

    End Function

    ''' <summary>
    ''' Returns the full path of the new workbook in the Renverex temp folder, or "" on any failure.
    ''' </summary>
    Public Function CreateNewWorkbook(Connection As TreeItemConnection, ProfileGuid As String, FileName As String) As String

        ' DetailBasic is created but not read in the steps below; the path is chosen from the
        ' profile's template, then the template's image or a blank workbook is saved under
        ' FileName.
        Dim DetailBasic As New Needle.Lookup.DetailBasic
        Dim TemplateGuid As String
        Dim TempFile As String
        Dim Ti As VbmWorkbookTemplateItem
        Dim SourceTemplateGuid As String
        Dim templateWorkbook As Excel.Workbook

        Try
            Dim TempTypeName As String = IO.Path.GetFileName(IO.Path.GetTempFileName)
            Dim TempTypeFolder As String = IO.Path.GetTempPath & "Renverex\"
            TempFile = TempTypeFolder & TempTypeName

            ' With an empty ProfileGuid, or one the Profile table does not find, Templates.Lookup
            ' receives an empty guid. In Visual Basic, Nothing compares equal to "", so a Nothing
            ' ProfileGuid also skips the profile lookup.
            SourceTemplateGuid = ""
            If ProfileGuid > "" Then
                Dim PrItem As VbmProfileItem
                PrItem = Connection.Database.TableHandlers.Profile.FindByGuid(ProfileGuid)
                If Not PrItem Is Nothing Then
                    SourceTemplateGuid = PrItem.TemplateGuid
                End If
            End If
            ' Removes any earlier file of the same name in the subfolder, so the SaveAs below does
            ' not meet an existing file.
            If IO.File.Exists(TempTypeFolder & FileName) Then IO.File.Delete(TempTypeFolder & FileName)

            ' Lookup's result chooses the path: "" stops with "", "<None>" gives a blank workbook,
            ' and any other value is looked up as a template guid.
            TemplateGuid = Connection.Database.TableHandlers.Templates.Lookup(SourceTemplateGuid, True)
            If TemplateGuid = "" Then
                Return ""
            End If
            If TemplateGuid = "<None>" Then
                templateWorkbook = oExcel.Application.Workbooks.Add
            Else
                Ti = Connection.Database.TableHandlers.Templates.FindByGuid(TemplateGuid)
                If Ti Is Nothing Then
                    Return ""
                End If
                ' The template image is written to TempFile, and Workbooks.Add(TempFile) then
                ' opens a new workbook based on that file as a template, so the template file
                ' itself is not edited.
                oNeedle.ByteArrayToFile(Compression.QuickCompression.Decompress(Ti.FileImage), TempFile)
                templateWorkbook = oExcel.Application.Workbooks.Add(TempFile)
            End If

            ' The new workbook is saved under the caller's FileName in the subfolder, and that
            ' full path is what callers get back.
            templateWorkbook.SaveAs(TempTypeFolder & FileName, , , , , , Excel.XlSaveAsAccessMode.xlNoChange, True, , , )
            templateWorkbook.Close()
            Return TempTypeFolder & FileName

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' SetupConnection wires this handler to Application when Excel is obtained, and FinishExcel
    ''' disconnects it before Application is released.
    ''' </summary>
    Public ApplicationEventHandler As New ExcelApplicationEventHandler
    ''' <summary>
    ''' Records whether an Excel get was attempted and whether it found an already running instance;
    ''' ToString prints it.
    ''' </summary>
    Public Status As New ExcelStatus

    ''' <summary>
    ''' Reuses a held Application. Otherwise it attaches to a running Excel with GetObject, or
    ''' starts one with CreateObject and adds a blank workbook to it. On Error Resume Next keeps
    ''' failures in these calls from raising, and every path returns True.
    ''' </summary>
    Private Function EnsureExistsExcelApplication() As Boolean

        If Not Application Is Nothing Then
            Return True
        End If

        ' IsExcelGetSucceeded ends True only when an existing Excel was attached. It is False when
        ' a new instance had to be started.
        Status.IsExcelGetAttempted = True
        On Error Resume Next
        Application = GetObject(, "Excel.Application")
        If Application Is Nothing Then
            Status.IsExcelGetSucceeded = False
            Application = CreateObject("Excel.Application")
            Application.Workbooks.Add()
        Else
            Status.IsExcelGetSucceeded = True
        End If
        ' Visible is set before InitialiseWindowHandle because Process.MainWindowHandle is zero
        ' for a process whose window is hidden.
        ApplicationEventHandler.SetupConnection(Application)
        Application.Visible = True
        InitialiseWindowHandle()
        Return True

    End Function

    ''' <summary>
    ''' Used as the owner window for messages raised from the workbook hooks, so they appear over
    ''' Excel rather than over the console.
    ''' </summary>
    Public ExcelWindowHandle As System.Windows.Forms.IWin32Window

    ''' <summary>
    ''' Takes the first process named EXCEL, so when several Excel processes run, the array order
    ''' decides whose window is used. With none running, the previous handle is kept.
    ''' </summary>
    Private Sub InitialiseWindowHandle()
        Dim excelArray() As Process

        excelArray = Process.GetProcessesByName("EXCEL")
        If excelArray.Length <> 0 Then
            ExcelWindowHandle = New Agora.Needle.IntPtrToIWin32Converter(excelArray(0).MainWindowHandle)

        End If

    End Sub

#End Region 'Application

#Region "Addin"

    ''' <summary>
    ''' For Excel versions below 12, the add-in is looked up in Application.AddIns under this name
    ''' with the .xla suffix added.
    ''' </summary>
    Public Const VisionAddInName As String = "LsAgXLB"
    Public Const VisionAddInNameFull As String = VisionAddInName & ".xla"
    ''' <summary>
    ''' For version 12 and above, FindCOMAddinByName compares this value with each COM add-in's
    ''' ProgId, ignoring case.
    ''' </summary>
    Public Const VisionAddInNameFull12 As String = "Dorveren Query and Analysis Add-in"
    ''' <summary>
    ''' Only one of ComAddIn and AddIn is filled, depending on whether
    ''' ValDouble(Application.Version) is below 12.
    ''' </summary>
    Public ComAddIn As Office.COMAddIn
    Public AddIn As Excel.AddIn
    ''' <summary>
    ''' Captures the add-in state before anything is changed, so FinishAddIn can put it back.
    ''' </summary>
    Public AddInStatus As New AddInStatus


    ''' <summary>
    ''' Probes the held add-in by reading Installed or Connect; only whether the read throws
    ''' matters. When it throws, the console is brought forward, a translated message naming the
    ''' current culture is shown and stored for the console panel, and True is returned. With no
    ''' add-in held, or when the read succeeds, it returns False.
    ''' </summary>
    Private Function IsMultilingualUserInterfacePackForOfficeRequired() As Boolean

        If AddIn Is Nothing And ComAddIn Is Nothing Then Return False
        Try
            Dim IsReadable As Boolean
            If Not AddIn Is Nothing Then
                IsReadable = AddIn.Installed
            ElseIf Not ComAddIn Is Nothing Then
                IsReadable = ComAddIn.Connect
            End If
        Catch
            SytarelMain.oConsole.FormActivate()
            Dim Message As String = oAgora.Translate("@XL_INSTALL_MUI", Threading.Thread.CurrentThread.CurrentCulture.DisplayName, ProjectDisplayName)
            SytarelMain.SafeMessage(Message)
            SytarelMain.ConsoleApplication.MessageForConsolePanel = Message
            Return True
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Starts or attaches Excel, finds the add-in for the running version, and installs or connects
    ''' it if needed. When the add-in is installed, it calls XL.LogOn and, after a failed LogOn,
    ''' reloads all installed add-ins before trying LogOn once more. The final XL.IsLoggedOn value
    ''' decides the result. Each failure path stops with Failed.
    ''' </summary>
    Private Function EnsureExistsVisionAddin() As Agora.Console.ConsoleApplicationLogonResult

        'Checks
        'Initialise excel
        'Checks by enabling and disabling addin
        'If it is still not loaded ask user to log off

        If Not EnsureExistsExcelApplication() Then Return Console.ConsoleApplicationLogonResult.Failed

        AddInStatus.IsLoggedOnWhenAddinGetWasAttempted = XL.IsLoggedOn   'This may seem pointless but it tells us the state of the addin BEFORE we start mucking around. If the addin is logged on does not neccesdsrilty mean is was installed prior to SYTAREL doing anything
        AddInStatus.IsAddInGetAttempted = True

        ' Version is a string, and ValDouble parses it regardless of the decimal separator. For
        ' example, "16.0" gives 16 and takes the COM add-in path, while "11.0" gives 11 and uses
        ' the AddIns collection.
        If ValDouble(Application.Version) < 12 Then
            AddIn = FindAddinByName(VisionAddInNameFull)
            ' A missing add-in is recorded as not installed and fails at once, before any state in
            ' Excel is changed.
            If AddIn Is Nothing Then
                AddInStatus.IsInstalledWhenAddinGetWasAttempted = False
                Return Console.ConsoleApplicationLogonResult.Failed
            End If
            If IsMultilingualUserInterfacePackForOfficeRequired() Then
                Return Console.ConsoleApplicationLogonResult.Failed
            End If
            ' Records whether the add-in was installed or connected before this method touched it;
            ' FinishAddIn uses this to decide whether to undo the install.
            AddInStatus.IsInstalledWhenAddinGetWasAttempted = False
            AddInStatus.IsInstalledWhenAddinGetWasAttempted = AddIn.Installed
        Else
            ComAddIn = FindCOMAddinByName(VisionAddInNameFull12)
            If ComAddIn Is Nothing Then
                AddInStatus.IsInstalledWhenAddinGetWasAttempted = False
                Return Console.ConsoleApplicationLogonResult.Failed
            End If
            If IsMultilingualUserInterfacePackForOfficeRequired() Then
                Return Console.ConsoleApplicationLogonResult.Failed
            End If
            AddInStatus.IsInstalledWhenAddinGetWasAttempted = False
            AddInStatus.IsInstalledWhenAddinGetWasAttempted = ComAddIn.Connect
        End If

        'if it is already logged in, do nothing
        If XL.IsLoggedOn Then
            AddInStatus.IsLoggedOnWhenAddinGetWasAttempted = True
            'if it is not installed then we need to install it, re-logon and flag that we need to do this at the finish
        Else
            ' When not logged on, one of three paths follows: an uninstalled add-in is installed
            ' or connected, an installed one gets XL.LogOn, and if LogOn returns False, all
            ' add-ins are reloaded and LogOn is retried.
            AddInStatus.IsLoggedOnWhenAddinGetWasAttempted = False
            If Not AddInStatus.IsInstalledWhenAddinGetWasAttempted Then
                If IsMultilingualUserInterfacePackForOfficeRequired() Then
                    Return Console.ConsoleApplicationLogonResult.Failed
                End If
                If ValDouble(Application.Version) < 12 Then
                    AddIn.Installed = True
                Else
                    ComAddIn.Connect = True
                End If
                ' Marks that this class changed the install state; FinishAddIn only restores
                ' settings when this is set.
                AddInStatus.IsInstalledForced = True
            Else
                If XL.LogOn Then
                Else
                    If IsMultilingualUserInterfacePackForOfficeRequired() Then
                        Return Console.ConsoleApplicationLogonResult.Failed
                    End If
                    ' The result of the second XL.LogOn is not checked here; the XL.IsLoggedOn
                    ' test below decides the outcome.
                    AddInForceAll()
                    XL.LogOn()
                End If
            End If
        End If

        'now we have everything installed, try to logon
        If XL.IsLoggedOn Then
            Return Console.ConsoleApplicationLogonResult.Succeeded
        End If
        Return Console.ConsoleApplicationLogonResult.Failed

    End Function

    Public XL As New VisionXL

    ''' <summary>
    ''' Errors inside are suppressed by On Error Resume Next, so a failure while starting Excel does
    ''' not raise to the caller.
    ''' </summary>
    Public Function InitialiseExcel() As Boolean

        'This functions checks the presence on excel
        'If necessary it will start excel 
        'It does not check or start Vision

        On Error Resume Next

        ' Excel is started only when no Application is held; a held one is ready.
        If Application Is Nothing Then
            InitialiseExcel = EnsureExistsExcelApplication()
        Else
            InitialiseExcel = True
        End If


    End Function

    ''' <summary>
    ''' Attaches only to an Excel that is already running, using GetObject and never CreateObject;
    ''' if none is running, it returns Failed. It finds the add-in only to run the language-pack
    ''' probe, and does not install, connect or record AddInStatus. When Application is already
    ''' held, it goes straight to the logon check.
    ''' </summary>
    Public Function IsLoggedOnAddinWhenConsoleInitialises() As Agora.Console.ConsoleApplicationLogonResult

        'check excel exists, do not startup
        On Error Resume Next
        If Application Is Nothing Then
            Application = GetObject(, "Excel.Application")
            If Application Is Nothing Then Return Console.ConsoleApplicationLogonResult.Failed
            Status.IsExcelGetSucceeded = True
            ' A missing add-in does not fail this method; the probe simply runs only when an
            ' add-in object was found.
            If ValDouble(Application.Version) < 12 Then
                AddIn = FindAddinByName(VisionAddInNameFull)
                If Not AddIn Is Nothing Then
                    If IsMultilingualUserInterfacePackForOfficeRequired() Then
                        Return Console.ConsoleApplicationLogonResult.Failed
                    End If
                End If
            Else
                ComAddIn = FindCOMAddinByName(VisionAddInNameFull12)
                If Not ComAddIn Is Nothing Then
                    If IsMultilingualUserInterfacePackForOfficeRequired() Then
                        Return Console.ConsoleApplicationLogonResult.Failed
                    End If
                End If
            End If
            ' The same wiring as EnsureExistsExcelApplication: events first, then Visible before
            ' the window handle is read.
            ApplicationEventHandler.SetupConnection(Application)
            Application.Visible = True
            InitialiseWindowHandle()
        End If

        If XL.IsLoggedOn Then
            Return Console.ConsoleApplicationLogonResult.Succeeded
        Else
            Return Console.ConsoleApplicationLogonResult.Failed
        End If

    End Function

    Public Function LogOn() As Agora.Console.ConsoleApplicationLogonResult

        'This will ensure EXCEL is running 
        'This will ensure that the addin is logged on and installed
        'Ie. It does everything
        Return EnsureExistsVisionAddin()

    End Function

    ''' <summary>
    ''' Returns the first COM add-in whose ProgId equals Name, ignoring case, or Nothing when none
    ''' matches.
    ''' </summary>
    Public Function FindCOMAddinByName(Name As String) As Office.COMAddIn
        For Each Ia As Office.COMAddIn In Application.COMAddIns
            If Ia.ProgId.ToUpper = Name.ToUpper Then Return Ia
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The AddIns collection is 1-based, hence the loop from 1 to Count; names are compared
    ''' ignoring case, and the first match wins.
    ''' </summary>
    Public Function FindAddinByName(Name As String) As Excel.AddIn
        For X = 1 To Application.AddIns.Count
            If Application.AddIns(X).Name.ToUpper = Name.ToUpper Then
                Return Application.AddIns(X)
            End If
        Next
        Return Nothing
    End Function

#End Region 'Addin

#Region "Workbooks"

    ''' <summary>
    ''' Declared WithEvents, so its Fire event reaches _TimerSave_Fire through the Handles clause.
    ''' </summary>
    Private WithEvents _TimerSave As WorkbookTimer
    ''' <summary>
    ''' Set just before the macro runs in TransferHelper; the poll that follows waits for the
    ''' workbook file's write time to pass it.
    ''' </summary>
    Private _WorkbookDateTime As Date
    ''' <summary>
    ''' Holds full paths exactly as WorkbookOpen received them; EnsureWorkbookClosed removes them by
    ''' the same string, and Finish clears the list.
    ''' </summary>
    Private _openedfiles As New Collections.Generic.List(Of String)

    ''' <summary>
    ''' Goes through each tracked workbook, asks the user about any that are unsaved, and returns
    ''' True if at least one was saved.
    ''' </summary>
    Public Function SaveAllWorkbooks() As Boolean
        Dim fn As String = ""
        Dim sd As Boolean = False

        For X As Integer = 0 To _openedfiles.Count - 1
            Try
                fn = IO.Path.GetFileName(_openedfiles(X))
                ' Excel's Workbooks collection is indexed by workbook name without a folder, so
                ' only the file name of the stored path is used.
                If Not Application.Workbooks(fn).Saved Then
                    If SytarelMain.SafeMessage(oAgora.Translate("@SAVECHANGES2", fn), , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Application.Workbooks(fn).Save()
                        sd = True
                    End If
                    ' Set on both Yes and No, so Excel will not ask again when the workbook later
                    ' closes. An exception for one workbook, for example one the user already
                    ' closed, is swallowed and the loop goes on.
                    Application.Workbooks(fn).Saved = True
                End If
            Catch
            End Try
        Next

        Return sd

    End Function

    ''' <summary>
    ''' Closes tracked workbooks first, then restores the add-in, then releases Excel. FinishAddIn
    ''' still needs Application to read the version, so it must run before FinishExcel.
    ''' </summary>
    Public Sub Finish()

        ' removeFromList is False because removing items while walking the list by index would
        ' shift later entries and skip them; the list is cleared afterwards instead.
        For c = 0 To _openedfiles.Count - 1
            EnsureWorkbookClosed(_openedfiles(c), False)
        Next
        _openedfiles.Clear()

        FinishAddIn()
        FinishExcel()
        ' Collects after the COM references have been dropped, so the wrappers they held can be
        ' finalised.
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Does nothing in development mode, or when IsInstalledForced is not set. Otherwise an add-in
    ''' that was not installed before is uninstalled or disconnected, and the COM object is
    ''' released. Example: the add-in was found uninstalled, so EnsureExistsVisionAddin set
    ''' Installed to True; here it is set back to False.
    ''' </summary>
    Private Sub FinishAddIn()

        ' set addin settings to previous settings

        If Not oNeedle.Debug.DeveloperFile.IsDevelopmentMode Then
            If AddInStatus.IsInstalledForced Then
                If ValDouble(Application.Version) < 12 Then
                    If Not AddInStatus.IsInstalledWhenAddinGetWasAttempted Then
                        AddIn.Installed = False
                    End If
                    If Not AddIn Is Nothing Then
                        oNeedle.Interop.ReleaseInteropObject(AddIn)
                        AddIn = Nothing
                    End If
                Else
                    If Not AddInStatus.IsInstalledWhenAddinGetWasAttempted Then
                        ComAddIn.Connect = False
                    End If
                    If Not ComAddIn Is Nothing Then
                        oNeedle.Interop.ReleaseInteropObject(ComAddIn)
                        ComAddIn = Nothing
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Disconnects the event handler before releasing Application, and swallows any exception, so
    ''' Finish always completes.
    ''' </summary>
    Private Sub FinishExcel()

        'set excel status flags accordingly
        'and cleanup

        If Application Is Nothing Then
            Exit Sub
        End If

        Try
            ApplicationEventHandler.RemoveConnection()
            oNeedle.Interop.ReleaseInteropObject(Application)
            Application = Nothing
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Produces two underlined sections, Excel status followed by add-in status, separated by CRLF,
    ''' from the two status objects' own ToString.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim B As New System.Text.StringBuilder

        B.Append("Excel Status")
        B.Append(vbCrLf)
        B.Append("============")
        B.Append(vbCrLf)
        B.Append(Status.ToString)
        B.Append(vbCrLf)
        B.Append("Addin Status")
        B.Append(vbCrLf)
        B.Append("============")
        B.Append(vbCrLf)
        B.Append(Me.AddInStatus.ToString)
        B.Append(vbCrLf)

        ToString = B.ToString

    End Function

    ''' <summary>
    ''' Toggling Installed off and on makes Excel unload and reload each installed add-in. Add-ins
    ''' that are not installed are left alone, and the collection is indexed from 1.
    ''' </summary>
    Public Sub AddInForceAll()

        If Not EnsureExistsExcelApplication() Then Exit Sub

        'reload manually
        For X = 1 To Application.AddIns.Count
            If Application.AddIns(X).Installed Then
                Application.AddIns(X).Installed = False
                Application.AddIns(X).Installed = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' The short form also removes the path from _openedfiles.
    ''' </summary>
    Public Function EnsureWorkbookClosed(Name As String) As Boolean
        Return EnsureWorkbookClosed(Name, True)
    End Function

    ''' <summary>
    ''' Indexing Workbooks with a name that is not open throws, so the Catch is how the False case
    ''' is reached. Name must be the workbook name Excel shows, not a path.
    ''' </summary>
    Public Function IsWorkbookOpen(Name As String) As Boolean
        Try
            If Application.Workbooks(Name) Is Nothing Then
                IsWorkbookOpen = False
            Else
                IsWorkbookOpen = True
            End If
        Catch ex As Exception
            IsWorkbookOpen = False
        End Try
    End Function
    ''' <summary>
    ''' A workbook that is not open is ignored silently.
    ''' </summary>
    Public Sub ActivateWorkbook(Name As String)
        Try
            Application.Workbooks(Name).Activate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Name may be a full path; only its file name is used to find the workbook. Unsaved changes
    ''' are saved without asking before Close(False), so the close itself never prompts. It returns
    ''' True also when the workbook was not open, and False only when an exception occurs.
    ''' </summary>
    Public Function EnsureWorkbookClosed(Name As String, removeFromList As Boolean) As Boolean

        Try
            Dim FileName As String = IO.Path.GetFileName(Name)
            If WorkbookIsOpen(FileName) Then
                If Not Application.Workbooks(FileName).Saved Then
                    Application.Workbooks(FileName).Save()
                End If
                Application.Workbooks(FileName).Close(False)
                ' The full Name is removed because WorkbookOpen stored the path exactly as it was
                ' given.
                If removeFromList = True Then
                    _openedfiles.Remove(Name)
                End If
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Opens with UpdateLinks False and AddToMru False, and Editable set from the argument. The
    ''' path is tracked only when Open succeeds; any exception returns False.
    ''' </summary>
    Public Function WorkbookOpen(FileName As String, Optional IsEditable As Boolean = False) As Boolean

        Try
            Application.Workbooks.Open(FileName,
                                        False, '  Optional ByVal UpdateLinks As Object, 
                                        ,' Optional ByVal ReadOnly As Object, 
                                        ,' Optional ByVal Format As Object, 
                                        ,' Optional ByVal Password As Object, 
                                        ,' Optional ByVal WriteResPassword As Object, 
                                        ,' Optional ByVal IgnoreReadOnlyRecommended As Object, 
                                        ,' Optional ByVal Origin As Object, 
                                        ,' Optional ByVal Delimiter As Object, 
                                        IsEditable, '  Optional ByVal Editable As Object, 
                                        ,' Optional ByVal Notify As Object, 
                                        ,' Optional ByVal Converter As Object, 
                                        False) ' Optional ByVal AddToMru As Object) 

            _openedfiles.Add(FileName)
            Return True

        Catch

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Add throws when the property already exists, which sends control to the update path. The
    ''' value is written only if it differs. If both attempts fail, the message of the first
    ''' exception is logged.
    ''' </summary>
    Public Sub WorkbookPropertiesSetValue(WorkbookName As String, PropertyName As String, Value As String)
        Try
            WorkbookPropertiesGet(WorkbookName).Add(PropertyName, False, Office.MsoDocProperties.msoPropertyTypeString, Value)
        Catch ex As Exception
            Try
                If Not WorkbookPropertiesGet(WorkbookName)(PropertyName).Value = Value Then
                    WorkbookPropertiesGet(WorkbookName)(PropertyName).Value = Value
                End If
            Catch exz As Exception
                oNeedle.Debug.Diagnostic(ex.Message)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Returns the workbook's CustomDocumentProperties, or Nothing after logging when the workbook
    ''' is not open. Callers index into the result inside their own Try.
    ''' </summary>
    Private Function WorkbookPropertiesGet(WorkbookName As String) As Object

        Try
            Return Application.Workbooks(WorkbookName).CustomDocumentProperties
        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' No return type is declared, so it returns Object: whatever Delete returns, or Nothing after
    ''' logging a failure.
    ''' </summary>
    Public Function WorkbookPropertiesDelete(WorkbookName As String, PropertyName As String)

        Try
            Return Application.Workbooks(WorkbookName).CustomDocumentProperties(PropertyName).Delete
        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Value is changed only on success. False means the workbook is not open or lacks the
    ''' property, which the hooks treat as "not our workbook".
    ''' </summary>
    Public Function WorkbookPropertiesGetValue(WorkbookName As String, PropertyName As String, ByRef Value As String) As Boolean
        Try
            Value = WorkbookPropertiesGet(WorkbookName)(PropertyName).Value
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Excel calls this before a save. For each initialised connection that knows the workbook's
    ''' guid, the user's right to save is checked, and a permitted save is queued through
    ''' StartWaitForWorkbookFileToSaveInExcel. Cancel is never set, so Excel writes the local file
    ''' even when permission is refused.
    ''' </summary>
    Public Sub HookWorkbookBeforeSave(Wb As Excel.Workbook, SaveAsUI As Boolean, ByRef Cancel As Boolean)

        ' TransferHelper sets IsTransferInProgress while the add-in macro runs, so saves made
        ' during a transfer are not queued.
        If IsTransferInProgress Or IsDuplicateInProgress Then Exit Sub

        Dim WsItem As VbmBudgetFileItemHelperWorkbook
        Dim BuItem As VbmBudgetUser
        Dim IsOk As Boolean
        Dim WorkbookGuid As String = ""

        If Not WorkbookPropertiesGetValue(Wb.Name, BudgetWorkbookDocumentProperty.WorkbookGuid, WorkbookGuid) Then Exit Sub

        For X As Integer = 0 To ConnectionDataCount - 1

            Dim TiFound As TreeItemConnection = ConnectionData(X)
            If TiFound Is Nothing Then Continue For
            If Not TiFound.IsInitialised Then Continue For

            IsOk = False

            'try finding the book, if it is already in there...whatever, no biggie we just save it
            WsItem = TiFound.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(WorkbookGuid)
            If Not WsItem Is Nothing Then

                Dim User As VbmUser = TiFound.Filter.CurrentUser
                ' A generic super-user profile passes without a per-file check.
                If oAgora.User.ProfileGrantsAccessTo(User.UserName, Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                    IsOk = True
                Else
                    'find the permissions in relation to this user
                    BuItem = TiFound.Database.TableHandlers.BudgetUser.FindByIdAndGuid(User.UserId, WsItem.File.Guid)
                    ' Access needs the WorkbookEdit bit in the user's permissions for this file.
                    ' For example, if Permissions includes WorkbookEdit, the And is non-zero and
                    ' IsOk becomes True.
                    IsOk = Not ((BuItem.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit) = 0)
                End If

                If Not IsOk Then

                    SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_SAVE"), ProjectDisplayName & " [" & TiFound.Text & "]", , , ExcelWindowHandle)

                Else

                    Try
                        ' The application mutex serialises queueing. The Finally block pauses 1.5
                        ' seconds and releases the mutex even if queueing throws. Because
                        ' StartWaitForWorkbookFileToSaveInExcel walks every connection itself, a
                        ' guid known to several connections is queued once per match.
                        SytarelMain.MutexSytarelApplication.WaitOne()
                        StartWaitForWorkbookFileToSaveInExcel(Wb.FullName, WsItem.File.Guid, WsItem.File.FileGuid)
                    Finally
                        Threading.Thread.Sleep(1500)
                        SytarelMain.MutexSytarelApplication.ReleaseMutex()
                    End Try

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Saves the workbook to the database when the save timer fires, with console tree events
    ''' suppressed during the save.
    ''' </summary>
    Private Sub _TimerSave_Fire(FullPath As String, WorkbookGuid As String, IsTransferInProgress As Boolean, WorkbookFileGuid As String) Handles _TimerSave.Fire

        ' The password check looks at Excel's active workbook. Finally also runs on this early
        ' exit, so TreeIgnoreEvents(False) is called then as well.
        Try

            'changed July08 to refuse to handle password workbooks
            If Application.ActiveWorkbook.HasPassword Then
                SytarelMain.SafeMessage("@WB_PWD_NOSUPP")
                Exit Sub
            End If

            SytarelMain.oConsole.TreeIgnoreEvents(True)
            SaveWorkbookToDatabase(FullPath, WorkbookGuid, IsTransferInProgress, WorkbookFileGuid)

        Finally
            SytarelMain.oConsole.TreeIgnoreEvents(False)
        End Try

    End Sub

    ''' <summary>
    ''' For a tagged workbook with unsaved changes, the user is asked instead of Excel. Saved is set
    ''' to True first, so Excel shows no prompt of its own. Yes saves the file and stores it through
    ''' every connection; No returns at once, and Excel then closes the workbook without its
    ''' changes.
    ''' </summary>
    Public Sub HookWorkbookBeforeClose(Wb As Excel.Workbook, ByRef Cancel As Boolean)

        Dim WorkbookGuid As String = ""

        If Not WorkbookPropertiesGetValue(Wb.Name, "GvbmBookGuid", WorkbookGuid) Then Exit Sub

        If Not Wb.Saved Then
            Wb.Saved = True
            If SytarelMain.SafeMessage(oAgora.Translate("@BGT_CONFSAVE", Wb.Name), , MessageBoxButtons.YesNo, MessageBoxIcon.Question, ExcelWindowHandle) = DialogResult.Yes Then
                Wb.Save()
                ' An empty WorkbookFileGuid makes SaveWorkbookToDatabaseSingle look the guid up
                ' itself.
                SaveWorkbookToDatabase(Wb.FullName, WorkbookGuid, False, "")
            Else
                Exit Sub
            End If
        End If

        ' Releases the COM reference this handler received. Cancel is never set, so the close goes
        ' ahead.
        oNeedle.Interop.ReleaseInteropObject(Wb)
        Wb = Nothing
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Tries every connection; an exception from one is swallowed so the rest are still tried. The
    ''' console tree is then flagged for refresh.
    ''' </summary>
    Private Sub SaveWorkbookToDatabase(FullPath As String, WorkbookGuid As String, IsFileImageOnly As Boolean, WorkbookFileGuid As String)

        For X As Integer = 0 To ConnectionDataCount - 1

            Try
                SaveWorkbookToDatabaseSingle(ConnectionData(X), FullPath, WorkbookGuid, WorkbookFileGuid)
            Catch
            End Try

        Next

        SytarelMain.ConsoleApplication.ConsoleTreeUpdate = True

    End Sub

    ''' <summary>
    ''' Acts only when this connection's BudgetFile table holds WorkbookGuid, and returns True only
    ''' when the whole store-and-clean-up sequence finishes. A missing file image, or any exception,
    ''' which is logged, leaves the default False.
    ''' </summary>
    Public Function SaveWorkbookToDatabaseSingle(Connection As TreeItemConnection, FullPath As String, WorkbookGuid As String, WorkbookFileGuid As String) As Boolean

        If Connection Is Nothing Then Return False
        If Not Connection.Database.TableHandlers.BudgetFile.FindByFileGuid(WorkbookGuid) Is Nothing Then

            Try

                Dim WorkbookBytes() As Byte
                Dim SourceFile As String
                Dim User As VbmUser = Connection.Filter.CurrentUser

                ' The saved file is copied to a fixed name in the temp folder and read from there;
                ' overwrite is True so a leftover copy does not fail the copy.
                SourceFile = IO.Path.GetTempPath & "\TempSource.xls"
                IO.File.Copy(FullPath, SourceFile, True)
                WorkbookBytes = oNeedle.FileToByteArray(SourceFile)
                If WorkbookBytes Is Nothing Then
                    Exit Function
                End If
                WorkbookBytes = Compression.QuickCompression.Compress(WorkbookBytes)

                ' The stored image is compressed, the same form the open paths decompress.
                EnumeratorItem = Connection.SaveFileToDatabase(VbmBudgetFileType.Workbook, WorkbookGuid, WorkbookBytes)

                IO.File.Delete(SourceFile)
                ' Marks Excel's active workbook as saved after the database copy has been stored.
                Application.ActiveWorkbook.Saved = True

                ' Callers without the workbook-file guid pass "", and it is then read from the
                ' BudgetFileWorkbookFile row for this workbook.
                If WorkbookFileGuid = "" Then
                    WorkbookFileGuid = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(WorkbookGuid).File.Guid
                End If
                ' Transfer values held for this workbook file are removed after every successful
                ' save.
                Connection.Database.TableHandlers.WorkbookTransferValues.Delete(WorkbookFileGuid)

                Return True

            Catch ex As Exception

                oAgora.Debug.Diagnostic(ex.Message)

            End Try

        End If
    End Function

    ''' <summary>
    ''' Reading Name throws when no workbook of that name is open, which yields False.
    ''' </summary>
    Private Function WorkbookIsOpen(WorkbookName As String) As Boolean

        Try
            Dim Name As String = Application.Workbooks(WorkbookName).Name
            Return True
        Catch ex As Exception
        End Try

        Return False

    End Function

#End Region 'Workbooks

#Region "Worksheets"

    ''' <summary>
    ''' Opens the workbook, or reuses it if already open, and lists its visible sheets with code
    ''' name and tab name. If it had to be opened from the database image, it is closed unsaved and
    ''' its temp file deleted. Failure to open returns Nothing; an exception after opening returns
    ''' whatever was collected so far.
    ''' </summary>
    Public Function GetWorkSheetNames(WorkbookHelper As VbmBudgetFileItemHelperWorkbook, IncludeNotesWorksheet As Boolean) As Generic.List(Of VbmBudgetWorksheet)

        Dim Wb As Excel.Workbook = Nothing
        Dim WorkbookIsInitiallyOpen As Boolean
        Dim WsFound As New Generic.List(Of VbmBudgetWorksheet)
        Dim FilePath As String

        Try

            FilePath = ""

            Wb = EnsureWorkbookIsOpen(WorkbookHelper, WorkbookIsInitiallyOpen, FilePath)
            If Wb Is Nothing Then
                GoTo ExitHandler
            End If

            Dim ws As Excel.Worksheet
            For X As Integer = 1 To Wb.Worksheets.Count
                ws = CType(Wb.Worksheets(X), Excel.Worksheet)
                ' Only xlSheetVisible passes, so hidden and very hidden sheets are left out.
                If ws.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                    ' Sheets are identified by CodeName because users can rename a tab but not
                    ' change its code name.
                    If ws.CodeName = WorkbookHelper.Workbook.NotesWorksheet And IncludeNotesWorksheet = False Then Continue For
                    Dim WsItem As New VbmBudgetWorksheet
                    WsItem.CodeName = ws.CodeName
                    WsItem.SheetName = ws.Name
                    WsFound.Add(WsItem)
                End If
            Next

            ' Saved is set to True before Close(False) so no prompt appears for a workbook this
            ' method opened itself.
            If Not WorkbookIsInitiallyOpen Then
                Wb.Saved = True
                Application.Workbooks(Wb.Name).Close(False)
                Try
                    IO.File.Delete(FilePath)
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

        oNeedle.Interop.ReleaseInteropObject(Wb)
        Wb = Nothing

        GC.Collect()

        Return WsFound

' Reached only when EnsureWorkbookIsOpen returned Nothing; Wb holds nothing there, so there is
' nothing to release.
ExitHandler:

        oAgora.Debug.Warning("Can't get sheet names form Workbook " & WorkbookHelper.File.Name)

        Return Nothing


    End Function

#End Region

#Region "Database transfer"

    ''' <summary>
    ''' Returns the workbook for the helper's file. An open workbook is reused when its guid
    ''' property matches; otherwise the stored image is written to a temp .xls and opened.
    ''' IsOpenAlready is only ever set to True, so callers pass a fresh False. FilePath receives the
    ''' path of the open or temp file.
    ''' </summary>
    Private Function EnsureWorkbookIsOpen(WorkbookHelper As VbmBudgetFileItemHelperWorkbook, ByRef IsOpenAlready As Boolean, ByRef FilePath As String) As Excel.Workbook

        Dim Wb As Excel.Workbook = Nothing

        Try

            If WorkbookIsOpen(WorkbookHelper.File.Name) Then
                Wb = Application.Workbooks(WorkbookHelper.File.Name)
                Dim WorkbookGuid As String = ""
                WorkbookPropertiesGetValue(WorkbookHelper.File.Name, BudgetWorkbookDocumentProperty.WorkbookGuid, WorkbookGuid)
                ' Excel cannot hold two workbooks with the same name, so a same-named workbook
                ' with a different guid is closed first. If it is still open afterwards, nothing
                ' is returned.
                If WorkbookHelper.Workbook.Guid = WorkbookGuid Then
                    IsOpenAlready = True
                    FilePath = Wb.FullName
                Else
                    Wb.Close()
                    If WorkbookIsOpen(WorkbookHelper.File.Name) Then
                        Return Nothing
                    End If
                End If
            End If

            If Not IsOpenAlready Then

                'create temp file
                Dim TempFileName As String = IO.Path.GetTempFileName
                ' Example: GetTempFileName returns a path ending tmpA1.tmp, so the workbook is
                ' written to tmpA1.tmp.xls, and the zero-byte tmpA1.tmp is deleted afterwards.
                FilePath = TempFileName & ".xls"

                'dump workbook file to file
                If Not oNeedle.ByteArrayToFile(Compression.QuickCompression.Decompress(WorkbookHelper.Workbook.FileImage), FilePath) Then
                    Return Nothing
                End If

                'delete the blank file
                IO.File.Delete(TempFileName)

                'open workbook
                Wb = Application.Workbooks.Open(FilePath, False, , , , , , , , , , , False)

                If Wb Is Nothing Then
                    Return Nothing
                End If

            End If

            Return Wb

        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Runs the transfer sheet by sheet in the order of the database worksheet list, stopping at
    ''' the first sheet that cannot be found or whose TransferHelper fails. It returns True only
    ''' when every sheet succeeds. In every case the workbook is closed without saving and released,
    ''' even if it was open before the call.
    ''' </summary>
    Public Function Transfer(Connection As TreeItemConnection, WorkbookHelper As VbmBudgetFileItemHelperWorkbook, IsValidateMode As Boolean, TemporaryTableName As String, ByRef FilePath As String, ByRef CreationTime As Date, ValuesFilePath As String) As Boolean

        Dim WorkbookIsInitiallyOpen As Boolean


        ' An empty FilePath is treated as failure as well, because the write time below is read
        ' from it.
        Dim Wb As Excel.Workbook = EnsureWorkbookIsOpen(WorkbookHelper, WorkbookIsInitiallyOpen, FilePath)
        If Wb Is Nothing Then
            Return False
        ElseIf FilePath = "" Then
            Return False
        End If
        ' CreationTime reports the file's last write time before any sheet is transferred.
        CreationTime = IO.File.GetLastWriteTime(FilePath)

        Dim BudgetVersion As Integer = WorkbookHelper.Budget(Connection).Version

        oAgora.Debug.Log("Excel Transfer", "Start")

        Dim ws As VbmBudgetWorksheet
        Dim A As Excel.Application
        Dim F As Boolean

        Try

            Wb.Activate()

            ' X is the zero-based position in the database list and is passed to TransferHelper as
            ' BalancingAllocRefOveride.
            For X As Integer = 0 To WorkbookHelper.Workbook.Worksheets.Count - 1

                ws = WorkbookHelper.Workbook.Worksheets(X)

                'test if sheet exists
                A = Application
                F = False
                ' Matches on CodeName, activates the sheet for the macro, and refreshes the stored
                ' SheetName from the tab name users see.
                For Y As Integer = 1 To Wb.Sheets.Count
                    If Wb.Sheets(Y).CodeName = ws.CodeName Then
                        Wb.Sheets(Y).Activate()
                        ws.SheetName = Wb.Sheets(Y).Name
                        F = True
                        Exit For
                    End If
                Next
                ' A missing sheet adds a message to MessageCollector and ends the transfer without
                ' trying the remaining sheets.
                If Not F Then
                    MessageCollector.AddMessage("  " & oAgora.Translate("@WORKBOOK") & " " & Wb.Name & " - " & oAgora.Translate("@WS_CANTFIND", ws.CodeName))
                    GoTo TransferExit
                End If

                If Not TransferHelper(FilePath, Connection, ws, IsValidateMode, BudgetVersion, WorkbookHelper, TemporaryTableName, X, ValuesFilePath) Then
                    GoTo TransferExit
                Else

                End If

                A = Nothing


                ws = Nothing

            Next 'work sheet X

            ' Reached only when the loop completes; every other path leaves the result at False.
            Transfer = True

        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
            MessageCollector.AddMessage(oNeedle.String.DebugMessageBuild("  Miscellaneous error:", "  " & New String("-"c, 20), "  " & ex.Message, "  " & New String("-"c, 20)))
        End Try

' Every path arrives here, including the GoTo jumps from inside the Try.
TransferExit:

        oAgora.Debug.Log("Excel Transfer", "Before Save and close")

        ' Marking the workbook saved makes Close(False) discard any changes without a prompt.
        Wb.Saved = True

        Wb.Close(False)

        oAgora.Debug.Log("Excel Transfer", "Before Cleanup")

        If WorkbookIsInitiallyOpen Then
            A = Nothing
        End If

        oNeedle.Interop.ReleaseInteropObject(Wb)
        Wb = Nothing

        GC.Collect()

        oAgora.Debug.Log("Excel Transfer", "End")


    End Function

    ''' <summary>
    ''' Builds a parameter file for one worksheet, runs the AgXLB_DataSend macro in Excel with it,
    ''' then waits up to about five seconds for the workbook file's write time to advance. It
    ''' returns True only when the macro returns a true value; the wait does not affect the result.
    ''' </summary>
    Private Function TransferHelper(FilePath As String, Connection As TreeItemConnection, ws As VbmBudgetWorksheet, IsValidateMode As Boolean, BudgetVersion As Integer, WorkbookHelper As VbmBudgetFileItemHelperWorkbook, TemporaryTableName As String, BalancingAllocRefOveride As Integer, ValuesFilePath As String) As Boolean


        Dim ParamFormatted As String = ""
        Dim ParamFile As String
        Dim CreationTime As Date
        Dim ReturnCode As Long
        Dim RowIndex As Integer
        Dim GEMInfo As List(Of Integer) = Nothing

        oAgora.Debug.Log("Excel Transfer Helper", "Start")

        ' Only the SytarelExtensionModule transfer style collects the extra GEMInfo integers;
        ' failing to collect them stops this sheet.
        Dim IsTransferStyleSytarelExtensionModule As Boolean = Connection.FentenoConfiguration.TransferStyleCurrent = FentenoConfigurationTransferStyle.SytarelExtensionModule
        If IsTransferStyleSytarelExtensionModule Then
            Dim PEx As SytarelExtensionModuleProfileDetail = Connection.Database.TableHandlers.ProfileExtend.GetDetail(WorkbookHelper.File.ProfileGuid, Connection.FentenoProductCode)
            Dim Pr As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(WorkbookHelper.File.ProfileGuid)
            If Not Connection.GEM.Active.PostTransferProcessingInfoFileCollect(GEMInfo, TemporaryTableName, WorkbookHelper, SytarelMain.User.UserName, Pr, PEx, WorkbookHelper.Budget(Connection), ws.CodeName) Then
                Return False
            End If
        End If

        ' Each Add2 call adds a named value to ParamFormatted, which is written to the parameter
        ' file below.
        With oAgora.Direct.LocalClient.Engine.Script
            .Add2(ParamFormatted, "ProductCode", Connection.FentenoProductCode)
            .Add2(ParamFormatted, "TransferFileName", ws.TransferFileName)
            ' Validate mode passes "0" so the posting script is not run; a real transfer passes
            ' "1".
            .Add2(ParamFormatted, "RunPostingScript", IIf(IsValidateMode, "0", "1"))
            .Add2(ParamFormatted, "PostingStyleVersion", "0")
            .Add2(ParamFormatted, "TransferStyle", CInt(Connection.FentenoConfiguration.TransferStyleCurrent))
            .Add2(ParamFormatted, "TransferTableName", TemporaryTableName)
            .Add2(ParamFormatted, "SystemDatabase", Connection.Database.SystemDatabase)
            .Add2(ParamFormatted, "BudgetVersion", BudgetVersion)
            .Add2(ParamFormatted, "WorkbookGuid", WorkbookHelper.File.Guid)
            .Add2(ParamFormatted, "WorksheetCodeName", ws.CodeName)
            .Add2(ParamFormatted, "UserName", SytarelMain.User.UserName)
            .Add2(ParamFormatted, "BalancingAllocRefOveride", BalancingAllocRefOveride)
            .Add2(ParamFormatted, "ValuesFilePath", ValuesFilePath)
            Dim BudgetGroup As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(WorkbookHelper.File.BudgetGroupGuid)
            ' Adjustment groups get "Y" so zero values are posted too; other groups get "N".
            .Add2(ParamFormatted, "IsPostZeroValues", IIf(BudgetGroup.IsAdjustmentGroup, "Y", "N"))

            Dim DsMandatoryData As SytarelExtensionModuleDataSendMandatoryData = Connection.GEM.Active.DataSendMandatoryDataGet
            .Add2(ParamFormatted, "DsmdHeaderFieldName", DsMandatoryData.HeaderFieldName)
            .Add2(ParamFormatted, "DsmdLastFieldName", DsMandatoryData.LastFieldName)
            .Add2(ParamFormatted, "DsmdWorkbookIdFieldName", DsMandatoryData.WorkbookIdFieldName)
            .Add2(ParamFormatted, "DsmdWorksheetIdFieldName", DsMandatoryData.WorksheetIdFieldName)

            Try
                If Not GEMInfo Is Nothing Then
                    ' Every GEMInfo value goes in under the same name, GEMInfoValue, in list
                    ' order.
                    For RowIndex = 0 To GEMInfo.Count - 1
                        .Add2(ParamFormatted, "GEMInfoValue", CStr(GEMInfo(RowIndex)))
                    Next
                End If
            Catch ex As Exception
                oAgora.Debug.Warning("Can't add GEM info file data")
                Return False
            End Try

        End With

        oAgora.Debug.Log("Excel Transfer Helper", "Writing file")

        ' The parameter file takes a fresh temp name with .gvbm added.
        ParamFile = IO.Path.GetTempFileName & ".gvbm"
        If oNeedle.StringToFile(ParamFormatted, ParamFile) Then

            Try

                oAgora.Debug.Log("Excel Transfer Helper", "Calling Excel")

                _WorkbookDateTime = IO.File.GetLastWriteTime(FilePath)
                ' Set so HookWorkbookBeforeSave ignores saves while the macro runs; it is cleared
                ' after the wait below.
                IsTransferInProgress = True

                If Application.Run("AgXLB_DataSend", ParamFile, 3) Then
                    TransferHelper = True
                End If

            Catch ex As Exception
                oNeedle.Debug.Diagnostic(ex.Message)
            End Try

        End If

        ' The wait runs even when the parameter file could not be written. Traced: the counter
        ' reaches 1 to 5 with a one-second sleep after each check, and on 6 the loop exits, so
        ' there are at most six checks and five seconds of sleep.
        Do
            ReturnCode += 1
            ' The fixed-width yyyyMMddHHmmss strings sort in time order, so a string comparison
            ' works. A write within the same second as _WorkbookDateTime is not seen as later.
            If IO.File.GetLastWriteTime(FilePath).ToString("yyyyMMddHHmmss") > _WorkbookDateTime.ToString("yyyyMMddHHmmss") Then Exit Do
            If ReturnCode > 5 Then Exit Do
            Threading.Thread.Sleep(1000)
        Loop

        IsTransferInProgress = False

        oAgora.Debug.Log("Excel Transfer Helper", "Finished Excel")

        Try
            IO.File.Delete(ParamFile)
        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Ready becomes True when a problem is found. Add-in logon is checked first, then a missing or
    ''' hidden Excel, and only the first problem's message is used. Any problem shows the message,
    ''' logs the console application off and returns False; True is returned only when neither check
    ''' finds a problem.
    ''' </summary>
    Public Function IsExcelReady() As Boolean

        Dim Ready As Boolean

        Dim ErrorMessage As String = ""

        If Not Ready Then
            If Not XL.IsLoggedOn Then
                ErrorMessage = oAgora.Translate("@VISION_XL_LOFF")
                Ready = True
            End If
        End If

        If Not Ready Then
            If Application Is Nothing OrElse Not Application.Visible = True Then
                ErrorMessage = oAgora.Translate("@EXCEL_CLOSED")
                Ready = True
            End If
        End If

        If Ready Then
            SytarelMain.SafeMessage(ErrorMessage & "  " & oAgora.Translate("@LOGOFF_APPNOW", ProjectDisplayName), , , MessageBoxIcon.Exclamation)
            If Not SytarelMain.oConsole.ConsoleApplicationLogoff(SytarelMain.ConsoleApplication) Then
                oAgora.Debug.Warning("Unable to log off application")
                Return False
            End If
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds one save-manager detail for each connection whose BudgetFileWorkbookFile table holds
    ''' FileGuid, each with a prepared connection string and the table names the save manager needs.
    ''' All details are queued in a single WorkbookSaveManager.Add. An exception for one connection
    ''' skips only that connection.
    ''' </summary>
    Private Sub StartWaitForWorkbookFileToSaveInExcel(FilePath As String, FileGuid As String, WorkbookGuid As String)

        Dim L As New List(Of WorkbookSaveManagerItemConnectionDetail)
        Dim TiConn As TreeItemConnection
        Dim BundleIndex As Integer = 0

        For X As Integer = 0 To ConnectionDataCount - 1

            Try

                TiConn = ConnectionData(X)

                If Not TiConn Is Nothing Then

                    Dim WsfwItem As VbmBudgetFileItemHelperWorkbook = TiConn.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(FileGuid)
                    If WsfwItem Is Nothing Then
                        Continue For
                    End If

                    WsfwItem.UpdateProcessingStatus(TiConn)
                    SytarelMain.oAgora.Fenteno.ProductFind(TiConn.FentenoProductCode)
                    Dim ConnectionString As String = TiConn.Object.ConnectionString
                    Dim IsTrustedConnection As Boolean = 0
                    Dim IsApiConnection As Boolean = 0
                    ' The matches are case-insensitive. A User ID string without a Password= part
                    ' gets the engine's list password appended, when one is known.
                    If ConnectionString.ToUpper.Contains("USER ID") Then
                        If ConnectionString.ToUpper.Contains("PASSWORD=") Then
                        ElseIf SytarelMain.oAgora.Direct.LocalClient.Engine.Connection.ListPassword <> "" Then
                            If Not ConnectionString.EndsWith(";") Then ConnectionString &= ";"
                            ConnectionString &= "Password=" & SytarelMain.oAgora.Direct.LocalClient.Engine.Connection.ListPassword & ";"
                        End If
                    ElseIf ConnectionString.ToUpper.Contains("TRUSTED_CONNECTION=YES") Then
                        IsTrustedConnection = True
                        IsApiConnection = 0
                    End If
                    ' IsApiConnection is never set to True here, so every string that lacks
                    ' Trusted_Connection=yes gets the Extended Properties value appended,
                    ' including User ID strings.
                    If Not IsTrustedConnection And Not IsApiConnection Then
                        If Not ConnectionString.EndsWith(";") Then ConnectionString &= ";"
                        ConnectionString &= "Extended Properties=""Trusted_Connection=yes"""
                    End If

                    ' The Application Name is replaced with "SYTAREL (Saver " plus the bundle index,
                    ' so these sessions can be told apart on the server.
                    Dim I As WorkbookSaveManagerItemConnectionDetail = New WorkbookSaveManagerItemConnectionDetail(SytarelMain.oAgora.Fenteno.ConnectionStringModify(ConnectionString, "Application Name", "SYTAREL (Saver " & BundleIndex.ToString & ")"), WsfwItem, TiConn.GetDateTime, TiConn.Database.TableHandlers.System.TableName, TiConn.Database.TableHandlers.BudgetFile.TableName, TiConn.Database.TableHandlers.BudgetWorkbook.TableName, TiConn.Database.TableHandlers.WorkbookTransferValues.TableName, "LastDisplayChange", TiConn.Database.TableHandlers.System.ConvertSytarelSystemTableLastUpdateStyleToString(SytarelSystemTableLastUpdateStyle.BudgetFile), TiConn.Database.TableHandlers.System.ConvertSytarelSystemTableLastUpdateStyleToString(SytarelSystemTableLastUpdateStyle.BudgetWorkbook))
                    L.Add(I)

                End If

            Catch
            End Try

        Next

        ' Nothing is queued when no connection had the workbook file.
        If L.Count = 0 Then
            Exit Sub
        End If

        ConsoleApplication.WorkbookSaveManager.Add(FilePath, L, FileGuid, WorkbookGuid)

    End Sub

#End Region 'Database transfer

#Region "Utilities"

    ''' <summary>
    ''' Parses a number string independently of the user's decimal separator, returning 0 for a
    ''' value that is empty or made of spaces. Errors are suppressed, so the function never raises.
    ''' </summary>
    Public Function ValDouble(ByVal Value As String) As Double

        ' VAL REPLACEMENT
        ' This function should not rely on Vision in any shape or form

        Static IsSeparatorKnown As Boolean
        Static DecimalSeparator As String

        If RTrim(Value) = "" Then
            ValDouble = 0 : Exit Function
        End If

        ' The separator is found once, as the second character of 1.2 formatted as "0.0". It is
        ' then kept in Static variables, which last for this instance's lifetime.
        If IsSeparatorKnown = False Then
            IsSeparatorKnown = True
            DecimalSeparator = Mid(Format(1.2, ("0.0")), 2, 1)
        End If

        On Error Resume Next
        Err.Clear()

        ' With a comma separator, "12.0" becomes "12,0", and assigning it to the Double converts
        ' it with the current culture, giving 12. If that fails, CDbl and then Val are tried in
        ' turn.
        If Not DecimalSeparator = "." Then

            ValDouble = Replace(Value, ".", DecimalSeparator, , , CompareMethod.Binary)
            'Windows binary translate number to string " uses windows localisation value " 
            If Not Err.Number = 0 Then
                Err.Clear()
                ValDouble = CDbl(Value)
                If Not Err.Number = 0 Then

                    ValDouble = Val(Replace(Value, DecimalSeparator, ".", , , CompareMethod.Binary))

                End If
            End If

        Else

            ' With a dot separator, CDbl is tried first. If it fails, Val reads the leading
            ' number, so "16.0.1234" gives 16.
            ValDouble = CDbl(Value)

            If Not Err.Number = 0 Then

                ValDouble = Val(Replace(Value, DecimalSeparator, ".", , , CompareMethod.Binary))

            End If

        End If

    End Function

#End Region

#Region "Enums"

#End Region

End Class

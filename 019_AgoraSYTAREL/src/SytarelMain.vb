' Holds the application-wide state of the Sytarel console and the helpers built on it. It keeps
' references to the console, the Excel handler, the Needle GUI and the Agora facade. A set of
' per-connection arrays shares one connection index; indexed properties grow each array when it is
' written, and ConnectionCloseAll closes every connection, unhooks the drag handlers and drops the
' arrays. Message helpers show dialogs through Needle or MessageBoxEx, but SafeMessage returns
' fixed answers while automating. Files dropped on a connection's import text box are checked for
' Excel names and passed to ReceiveHelper with the connection chosen by the box's Tag.
Option Explicit On
Option Strict On
Imports Agora.Needle
Imports Microsoft.Office.Interop.Excel
Imports Agora.Gateway
Imports ADODB

''' <summary>Shared state and helpers of the Sytarel application</summary>
Module SytarelMain
    ''' <summary>
    ''' The padding that fixed-width text columns return after their value; TrimEnd removes it.
    ''' </summary>
    Public Const vACHAR_TRIMCHARS As String = " "
#Region "SytarelCode"

#Region "Console"
    Friend oConsole As Agora.Console.ConsoleDetail
    Friend ConsoleApplication As VbmApplication
    Friend ConsoleTreeItemIconIndex As VbmTreeIconIndex
#End Region

#Region "constants"
    Friend Const ProjectClientGroup As String = "SYTAREL"
    Friend Const ZipPassword As String = "<zip-password>"
#End Region

#Region "Variables"
    ''The Excel Handler
    Friend oExcel As ExcelHandler

    'The Needle Main Utilises Gui Objects
    Friend oNeedle As Main
    'Run the version free Agora Facade
    Friend oAgora As AgoraFacade
    ''' <summary>
    ''' Serves as the dialog caption whenever SafeMessage (outside automation) or
    ''' SafeMessageYesNoBothAllCancel gets an empty caption.
    ''' </summary>
    Friend ProjectDisplayName As String
    Friend GemForAlriVikynchronisationVersion As String

    Friend MessageCollector As MessageCollector
    Friend User As VbmUser

    Friend DateTimeDefault As Date

    Friend IsDemoMode As Boolean
    Private IsIgnoreAllEvents As Boolean
    ''Mutex used to suspend all Fenteno Events
    Friend MutexSytarelApplication As System.Threading.Mutex
    Private _MutexWait As Boolean
    Private _MutexCaller As String

    Friend IsTransferInProgress As Boolean
    Friend IsDuplicateInProgress As Boolean
    Friend IconHashTable As Hashtable

    ''' <summary>
    ''' The cut object, its connection slot and its console tree item belong together:
    ''' ConnectionCloseAll resets all three at once and sets CutConnectionIndex to -1, a value no
    ''' slot uses, because slots start at 0.
    ''' </summary>
    Public CutObject As SytarelBudgetObject
    Public CutConnectionIndex As Integer
    Public CutConsoleTreeItem As Agora.Console.ConsoleTreeItem
#End Region

#Region "Backup"
    'Backup version starts at 1 and is increased by 1 on each change
    'Version 0 files have no version number

    'Change History:
    '**********************************
    'Backup Version No: 2
    '__________________________________
    'Date:01/12/2007
    'Summary:
    'WorkbookTransferList:Added StorageFileName
    'StoredFileTransferList:Added
    'CommandFile TransferList:Added StorageFileName
    'FileToTransfer:Added StorageFileName
    'TransferListWriter.AddCommandFile:Added StorageFileName
    'TransferListWriter.AddCompleteWorkbook:Added StorageFileName
    'TransferListWriter.AddFile:Added StorageFileName
    'TransferListWriter.AddCompleteBudget:Different signature
    'PlanData:Changed spelling of Vbm File Name to Storge File Name, and
    'Excludes Actual data zone Files after Month 12
    '
    '**********************************

    '**********************************
    'Backup Version No: 3
    '__________________________________
    'Date: 8-July-2008
    'Summary:
    'BackupHelper.BackupPlan now places MultiUserIDLocal in the serialised
    'file if the Budget is Multiuser
    'It closes the workbooks (if they are open) before backing up so that 
    'version control works
    'This file is version 3 or higher
    '
    '**********************************

    '**********************************
    'Backup Version No: 4
    '__________________________________
    'Date: 6-Feb-2008
    'Summary:
    'Added FileControl.GetCopiedFromVbmFileName to allow childbudgets to be 
    'backed up
    '
    'This file is version 4 or higher
    '
    '**********************************

#End Region

#Region "SYTAREL Backup File behaviour"
    Public Const BackupVersionCurrentlySupported As Integer = 3 '8-July-2008 'Last updated 12-August-2008
#End Region

#Region "properties"
    ''' <summary>
    ''' These arrays are parallel and share one index: ConnectionCloseAll walks _ConnectionData,
    ''' ConnectionObject and _ImportZoneToolbarItem with the same i, and the import-zone drop uses a
    ''' text box's Tag as the index into _ConnectionData. Each array stays Nothing until its
    ''' property setter first writes a slot.
    ''' </summary>
    Private _ConnectionData As TreeItemConnection()       'stores additional information per connection
    Private _ConnectionObject As ADODB.Connection()       'Database Object
    Private _FilterComboMenu As Agora.Console.ConsoleMenuBarItemComboBox()       'stores list of combo boxes used for filters on Tree-Objects 
    Private _FilterComboToolbar As Agora.Console.ConsoleMenuBarItemComboBox()       'stores list of combo boxes used for filters on Tree-Objects 
    Private _FilterComboPopup As Agora.Console.ConsoleMenuBarItemComboBox()       'stores list of combo boxes used for filters on Tree-Objects 
    Private _Filter As Filter()       'filter is empty in this DatabaseHandler
    Private _GEM As SytarelExtensionModuleFacade()      'instance of one GEM 
    Private _Database As DatabaseHandlerEnvironment()
    Private _FormControllers As FormControllerHelper()
    Private _TableHandlers As DatabaseHandlerEnvironmentTableHandler()
    Private _DtoSuperField As Agora.Engine.csDtoFieldList()
    Private _ImportZoneToolbarItem As System.Windows.Forms.ToolStripTextBox()
    ''' <summary>
    ''' Set by the first DragOver of a drag so the dropped data is analysed only once; DragEnter,
    ''' DragLeave and DragDrop clear it so the next drag is analysed again.
    ''' </summary>
    Private _IsDragDataAnalysed As Boolean

    Private _CommandRegister As Hashtable()
    Private _MenuStripItemRegister As Hashtable() 'Stores links to the Menu strip items which don't need a command
    Private _ToolStripItemRegister As Hashtable()
    Private _ContextMenuStripItemRegister As Hashtable()
    Private _SeparatorItemRegister As Hashtable()
    Private _ConnectionToolStrip As System.Windows.Forms.ToolStrip()

    ''' <summary>
    ''' When True, SafeMessage shows no dialog and returns a fixed answer instead, so an unattended
    ''' run never waits for a user.
    ''' </summary>
    Friend IsAutomating As Boolean
    Public AutomationLog As List(Of String)
    Public AutomationTask As VbmAutomationTask
#End Region

#Region "Routines"

#Region "Handlers"
#Region "Excel object code"

    ''' <summary>
    ''' Outside automation it fills in a missing caption and passes every argument on to
    ''' oNeedle.SafeMessage, whose result it returns unchanged.
    ''' </summary>
    Public Function SafeMessage(ByVal Text As String, Optional ByVal Caption As String = "", Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal Icon As MessageBoxIcon = MessageBoxIcon.Error, Optional ByVal Owner As System.Windows.Forms.IWin32Window = Nothing) As DialogResult

        ' Each case returns the declining or non-committal button, so an automated caller never
        ' confirms anything by default: OKCancel and RetryCancel give Cancel, YesNo and
        ' YesNoCancel give No, AbortRetryIgnore gives Ignore, and only plain OK gives OK. Any
        ' other Buttons value falls through, and the function returns the default DialogResult,
        ' None.
        If IsAutomating Then
            Select Case Buttons
                Case MessageBoxButtons.AbortRetryIgnore
                    Return DialogResult.Ignore
                Case MessageBoxButtons.OK
                    Return DialogResult.OK
                Case MessageBoxButtons.OKCancel
                    Return DialogResult.Cancel
                Case MessageBoxButtons.RetryCancel
                    Return DialogResult.Cancel
                Case MessageBoxButtons.YesNo
                    Return DialogResult.No
                Case MessageBoxButtons.YesNoCancel
                    Return DialogResult.No
            End Select
        Else
            ' VB's string = treats Nothing as equal to "", so a caption passed as Nothing is also
            ' replaced by ProjectDisplayName.
            If Caption = "" Then
                Caption = ProjectDisplayName
            End If
            Return oNeedle.SafeMessage(Text, Caption, Buttons, Icon, Owner)
        End If

    End Function
    ''' <summary>
    ''' Unlike SafeMessage, this helper does not check IsAutomating, so it always shows the dialog
    ''' and blocks until it is answered. The Integer from MessageBoxEx.Show is returned as it
    ''' stands.
    ''' </summary>
    Public Function SafeMessageYesNoBothAllCancel(ByVal Text As String, Optional ByVal Caption As String = "", Optional ByVal Icon As Drawing.Icon = Nothing) As Integer
        If Caption = "" Then
            Caption = ProjectDisplayName
        End If

        ' The five labels are translated at call time and added in a fixed order. Code that reads
        ' the returned Integer depends on that order, so reordering or inserting labels changes
        ' what every caller receives.
        Dim oList As New List(Of String)
        With oList
            .Add(oAgora.Translate("@YES &Y"))              'Item 00
            .Add(oAgora.Translate("@NO &N"))                'Item 01
            .Add(oAgora.Translate("@YES_ALL&"))             'Item 02
            .Add(oAgora.Translate("@NO_ALL&"))        'Item 03
            .Add(oAgora.Translate("@CANCEL&"))        'Item 04
        End With
        Dim MessageBox As New MessageBoxEx(Text, Caption, oList, Icon, 4, 3)
        Return MessageBox.Show
    End Function
#End Region

    'Closes all Connections currently open to either a standalone or a multiuser database
    Public Sub ConnectionCloseAll()
        ' If no connection was ever stored, _ConnectionData is Nothing, so reading Length throws.
        ' The outer Catch then swallows the error and nothing below runs, including the clearing
        ' of the arrays.
        Try
            For i As Integer = 0 To _ConnectionData.Length - 1
                ' Each slot has its own Try, so a failure stops only that slot's remaining steps
                ' and the loop moves on. For example, an empty padding slot throws on
                ' IsInitialised, and its connection is neither closed nor unhooked.
                Try
                    Dim myConnData As TreeItemConnection
                    myConnData = _ConnectionData(i)
                    ' Finish runs only on initialised connection data, but the connection object
                    ' is still passed to Fenteno for closing either way.
                    If myConnData.IsInitialised Then
                        myConnData.Finish()
                    End If
                    ' Fenteno closes the connection before the slot is cleared, because
                    ' afterwards the object can no longer be reached.
                    oAgora.Fenteno.ConnectionClose(ConnectionObject(i))
                    ConnectionObject(i) = Nothing
                    ' These four RemoveHandler calls undo the four AddHandler calls in the
                    ' ImportZoneToolbarItem setter, so a text box that outlives this cleanup no
                    ' longer sends drag events to this module.
                    RemoveHandler _ImportZoneToolbarItem(i).DragEnter, AddressOf ImportZone_DragEnter
                    RemoveHandler _ImportZoneToolbarItem(i).DragLeave, AddressOf ImportZone_DragLeave
                    RemoveHandler _ImportZoneToolbarItem(i).DragDrop, AddressOf ImportZone_DragDrop
                    RemoveHandler _ImportZoneToolbarItem(i).DragOver, AddressOf ImportZone_DragOver

                Catch ex As Exception
                    'Connection may not be initialised so default error trapping just in case...
                End Try
            Next

            'remove all allocated arrays and registers
            _ConnectionData = Nothing
            ' After these are dropped, the first setter call on each indexed property allocates a
            ' fresh array of 11 slots, so connections can be registered again from index 0.
            _ConnectionObject = Nothing
            _FilterComboMenu = Nothing
            _FilterComboToolbar = Nothing
            _FilterComboPopup = Nothing
            _Filter = Nothing
            _GEM = Nothing
            _Database = Nothing
            _FormControllers = Nothing
            _TableHandlers = Nothing
            _CommandRegister = Nothing
            _MenuStripItemRegister = Nothing
            _ToolStripItemRegister = Nothing
            _ContextMenuStripItemRegister = Nothing
            _ConnectionToolStrip = Nothing
            _SeparatorItemRegister = Nothing
            _ImportZoneToolbarItem = Nothing


            CutObject = Nothing
            ' -1 lies outside every slot index and marks that no object is waiting to be pasted.
            CutConnectionIndex = -1
            CutConsoleTreeItem = Nothing

            'free memory
            GC.Collect()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Scans the slots in index order and returns the first initialised connection whose product
    ''' code matches. It returns Nothing when the array was never allocated, when no slot matches,
    ''' or when the only matches are not yet initialised.
    ''' </summary>
    Public Function FindConnectionDataByFentenoProductCode(ByVal FentenoProductCode As String) As TreeItemConnection
        If _ConnectionData Is Nothing Then Return Nothing
        For i As Integer = 0 To _ConnectionData.Length - 1
            ' The array is padded beyond the used slots, so empty entries are normal and must be
            ' skipped before reading IsInitialised.
            If Not (ConnectionData(i) Is Nothing) Then
                If ConnectionData(i).IsInitialised Then
                    If ConnectionData(i).FentenoProductCode = FentenoProductCode Then
                        Return ConnectionData(i)
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function

#Region "properties"

    ''' <summary>
    ''' Counts allocated slots, padding included, not live connections: after a single write at
    ''' index 0 it returns 11. It throws while _ConnectionData is still Nothing.
    ''' </summary>
    Public ReadOnly Property ConnectionDataCount() As Integer
        Get
            Return _ConnectionData.Length
        End Get
    End Property

    ''' <summary>
    ''' Each indexed setter below follows the same growth rule. The first write allocates slots 0 to
    ''' 10, and a write at or past the end grows the array to Index + 11 slots, keeping the existing
    ''' entries.
    ''' </summary>
    Public Property ConnectionData(ByVal Index As Integer) As TreeItemConnection
        Get
            If _ConnectionData Is Nothing Then
                Return Nothing
            Else
                Return _ConnectionData(Index)
            End If
        End Get
        Set(ByVal Value As TreeItemConnection)
            If _ConnectionData Is Nothing Then
                ' Example: with 11 slots (0 to 10), writing index 11 finds Length 11 <= 11, so
                ' NewCount is 21 and the array becomes 22 slots, leaving 12 to 21 empty for later
                ' connections.
                ReDim _ConnectionData(10)
            ElseIf _ConnectionData.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _ConnectionData(NewCount)
            End If
            _ConnectionData(Index) = Value
        End Set
    End Property

    Public Property ConnectionObject(ByVal Index As Integer) As ADODB.Connection
        Get
            ' Unlike ConnectionData, this getter has no Nothing check, so reading before the first
            ' write, or after ConnectionCloseAll, raises a NullReferenceException; most getters
            ' below behave the same way.
            Return _ConnectionObject(Index)
        End Get
        Set(ByVal Value As ADODB.Connection)
            If _ConnectionObject Is Nothing Then
                ReDim _ConnectionObject(10)
            ElseIf _ConnectionObject.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _ConnectionObject(NewCount)
            End If
            _ConnectionObject(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Same lazy allocation and growth as ConnectionData: a read returns Nothing for a slot inside
    ''' the array that was never written.
    ''' </summary>
    Public Property FilterComboMenu(ByVal Index As Integer) As Agora.Console.ConsoleMenuBarItemComboBox
        Get
            Return _FilterComboMenu(Index)
        End Get
        Set(ByVal Value As Agora.Console.ConsoleMenuBarItemComboBox)
            If _FilterComboMenu Is Nothing Then
                ReDim _FilterComboMenu(10)
            ElseIf _FilterComboMenu.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _FilterComboMenu(NewCount)
            End If
            _FilterComboMenu(Index) = Value
        End Set
    End Property

    Public Property FilterComboToolbar(ByVal Index As Integer) As Agora.Console.ConsoleMenuBarItemComboBox
        Get
            Return _FilterComboToolbar(Index)
        End Get
        Set(ByVal Value As Agora.Console.ConsoleMenuBarItemComboBox)
            If _FilterComboToolbar Is Nothing Then
                ReDim _FilterComboToolbar(10)
            ElseIf _FilterComboToolbar.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _FilterComboToolbar(NewCount)
            End If
            _FilterComboToolbar(Index) = Value
        End Set
    End Property

    Public Property FilterComboPopup(ByVal Index As Integer) As Agora.Console.ConsoleMenuBarItemComboBox
        Get
            Return _FilterComboPopup(Index)
        End Get
        Set(ByVal Value As Agora.Console.ConsoleMenuBarItemComboBox)
            If _FilterComboPopup Is Nothing Then
                ReDim _FilterComboPopup(10)
            ElseIf _FilterComboPopup.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _FilterComboPopup(NewCount)
            End If
            _FilterComboPopup(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores one Filter per connection slot, allocated and grown like the other indexed
    ''' properties.
    ''' </summary>
    Public Property Filter(ByVal Index As Integer) As Filter
        Get
            Return _Filter(Index)
        End Get
        Set(ByVal Value As Filter)
            If _Filter Is Nothing Then
                ReDim _Filter(10)
            ElseIf _Filter.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _Filter(NewCount)
            End If
            _Filter(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the extension module facade for each connection slot, indexed like ConnectionData.
    ''' </summary>
    Public Property GEM(ByVal Index As Integer) As SytarelExtensionModuleFacade
        Get
            Return _GEM(Index)
        End Get
        Set(ByVal Value As SytarelExtensionModuleFacade)
            If _GEM Is Nothing Then
                ReDim _GEM(10)
            ElseIf _GEM.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _GEM(NewCount)
            End If
            _GEM(Index) = Value
        End Set
    End Property

    Public Property Database(ByVal Index As Integer) As DatabaseHandlerEnvironment
        Get
            Return _Database(Index)
        End Get
        Set(ByVal Value As DatabaseHandlerEnvironment)
            If _Database Is Nothing Then
                ReDim _Database(10)
            ElseIf _Database.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _Database(NewCount)
            End If
            _Database(Index) = Value
        End Set
    End Property

    Public Property FormControllers(ByVal Index As Integer) As FormControllerHelper
        Get
            Return _FormControllers(Index)
        End Get
        Set(ByVal Value As FormControllerHelper)
            If _FormControllers Is Nothing Then
                ReDim _FormControllers(10)
            ElseIf _FormControllers.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _FormControllers(NewCount)
            End If
            _FormControllers(Index) = Value
        End Set
    End Property

    Public Property TableHandlers(ByVal Index As Integer) As DatabaseHandlerEnvironmentTableHandler
        Get
            Return _TableHandlers(Index)
        End Get
        Set(ByVal Value As DatabaseHandlerEnvironmentTableHandler)
            If _TableHandlers Is Nothing Then
                ReDim _TableHandlers(10)
            ElseIf _TableHandlers.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _TableHandlers(NewCount)
            End If
            _TableHandlers(Index) = Value
        End Set
    End Property

    Public Property DtoSuperField(ByVal Index As Integer) As Agora.Engine.csDtoFieldList
        Get
            Return _DtoSuperField(Index)
        End Get
        Set(ByVal Value As Agora.Engine.csDtoFieldList)
            If _DtoSuperField Is Nothing Then
                ReDim _DtoSuperField(10)
            ElseIf _DtoSuperField.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _DtoSuperField(NewCount)
            End If
            _DtoSuperField(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Each slot holds a whole Hashtable for one connection; the setter replaces the table
    ''' reference and does not merge entries.
    ''' </summary>
    Public Property CommandRegister(ByVal Index As Integer) As Hashtable
        Get
            Return _CommandRegister(Index)
        End Get
        Set(ByVal Value As Hashtable)
            If _CommandRegister Is Nothing Then
                ReDim _CommandRegister(10)
            ElseIf _CommandRegister.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _CommandRegister(NewCount)
            End If
            _CommandRegister(Index) = Value
        End Set
    End Property

    Public Property MenuStripItemRegister(ByVal Index As Integer) As Hashtable 'Stores links to the Menu strip items which don't need a command
        Get
            Return _MenuStripItemRegister(Index)
        End Get
        Set(ByVal Value As Hashtable)
            If _MenuStripItemRegister Is Nothing Then
                ReDim _MenuStripItemRegister(10)
            ElseIf _MenuStripItemRegister.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _MenuStripItemRegister(NewCount)
            End If
            _MenuStripItemRegister(Index) = Value
        End Set
    End Property

    Public Property ToolStripItemRegister(ByVal Index As Integer) As Hashtable
        Get
            Return _ToolStripItemRegister(Index)
        End Get
        Set(ByVal Value As Hashtable)
            If _ToolStripItemRegister Is Nothing Then
                ReDim _ToolStripItemRegister(10)
            ElseIf _ToolStripItemRegister.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _ToolStripItemRegister(NewCount)
            End If
            _ToolStripItemRegister(Index) = Value
        End Set
    End Property

    Public Property ContextMenuStripItemRegister(ByVal Index As Integer) As Hashtable
        Get
            Return _ContextMenuStripItemRegister(Index)
        End Get
        Set(ByVal Value As Hashtable)
            If _ContextMenuStripItemRegister Is Nothing Then
                ReDim _ContextMenuStripItemRegister(10)
            ElseIf _ContextMenuStripItemRegister.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _ContextMenuStripItemRegister(NewCount)
            End If
            _ContextMenuStripItemRegister(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Like ConnectionData, this getter returns Nothing while no tool strip has been stored, so
    ''' callers can test for a strip before any connection has built one.
    ''' </summary>
    Public Property ConnectionToolStrip(ByVal Index As Integer) As System.Windows.Forms.ToolStrip
        Get
            If _ConnectionToolStrip Is Nothing Then
                Return Nothing
            Else
                Return _ConnectionToolStrip(Index)
            End If
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStrip)
            If _ConnectionToolStrip Is Nothing Then
                ReDim _ConnectionToolStrip(10)
            ElseIf _ConnectionToolStrip.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _ConnectionToolStrip(NewCount)
            End If
            _ConnectionToolStrip(Index) = Value
        End Set
    End Property

    Public Property SeparatorItemRegister(ByVal Index As Integer) As Hashtable
        Get
            Return _SeparatorItemRegister(Index)
        End Get
        Set(ByVal Value As Hashtable)
            If _SeparatorItemRegister Is Nothing Then
                ReDim _SeparatorItemRegister(10)
            ElseIf _SeparatorItemRegister.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _SeparatorItemRegister(NewCount)
            End If
            _SeparatorItemRegister(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter also wires the four drag handlers to the new text box. Storing the same box twice
    ''' attaches each handler twice, so every drag event then runs its handler twice, while
    ''' ConnectionCloseAll removes one copy. A Nothing value is stored first and then makes
    ''' AddHandler throw.
    ''' </summary>
    Public Property ImportZoneToolbarItem(ByVal Index As Integer) As System.Windows.Forms.ToolStripTextBox
        Get
            Return _ImportZoneToolbarItem(Index)
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStripTextBox)
            If _ImportZoneToolbarItem Is Nothing Then
                ReDim _ImportZoneToolbarItem(10)
            ElseIf _ImportZoneToolbarItem.Length <= Index Then
                Dim NewCount As Integer = Index + 10
                ReDim Preserve _ImportZoneToolbarItem(NewCount)
            End If
            _ImportZoneToolbarItem(Index) = Value
            ' These handlers are shared by every import text box; the drop handler tells the boxes
            ' apart only by their Tag.
            AddHandler _ImportZoneToolbarItem(Index).DragEnter, AddressOf ImportZone_DragEnter
            AddHandler _ImportZoneToolbarItem(Index).DragDrop, AddressOf ImportZone_DragDrop
            AddHandler _ImportZoneToolbarItem(Index).DragLeave, AddressOf ImportZone_DragLeave
            AddHandler _ImportZoneToolbarItem(Index).DragOver, AddressOf ImportZone_DragOver
        End Set
    End Property

    ''' <summary>
    ''' Collects the Excel file names from the drop and imports them into the connection whose index
    ''' is in the text box's Tag. Any failure during the import is swallowed, so a failed drop
    ''' leaves no message from this handler.
    ''' </summary>
    Private Sub ImportZone_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        _IsDragDataAnalysed = False
        ' A Nothing result means the data held no usable Excel file names, and the drop is
        ' ignored.
        Dim myFileNames As ArrayList = ReceiveHelper.ExtractExcelFileNamesFromData(e.Data)
        If myFileNames Is Nothing Then Exit Sub
        Dim myFiles As New System.Text.StringBuilder
        For i As Integer = 0 To myFileNames.Count - 1
            myFiles.Append(myFileNames.Item(i).ToString & vbCrLf)
        Next
        Try
            Dim myToolStripTextBox As System.Windows.Forms.ToolStripTextBox
            myToolStripTextBox = DirectCast(sender, System.Windows.Forms.ToolStripTextBox)
            ' The Tag must hold the connection index. CType of a Tag left as Nothing gives 0, so
            ' an untagged box imports into slot 0, and a non-numeric Tag throws into the Catch.
            If ReceiveHelper.ImportExcelWorkbooks(_ConnectionData(CType(myToolStripTextBox.Tag, Integer)), myFileNames) Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Entering the box starts a new drag, so the data must be analysed again on the next DragOver.
    ''' </summary>
    Private Sub ImportZone_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        _IsDragDataAnalysed = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clearing the flag here means a drag that leaves and re-enters is checked afresh.
    ''' </summary>
    Private Sub ImportZone_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        _IsDragDataAnalysed = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Only the first DragOver after the flag is cleared sets Effect: Copy when Excel file names
    ''' can be extracted, otherwise None. Later DragOver events during the same drag skip this
    ''' extraction.
    ''' </summary>
    Private Sub ImportZone_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If Not _IsDragDataAnalysed Then
            If ReceiveHelper.ExtractExcelFileNamesFromData(e.Data) Is Nothing Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Copy
            End If
        End If
        ' Set even when the data was rejected, so rejected data is also analysed only once per
        ' drag.
        _IsDragDataAnalysed = True
        Exit Sub
    End Sub

    ''' <summary>
    ''' Maps each of the five known object styles to the translation of its resource key, so the
    ''' text follows the current language.
    ''' </summary>
    Public Function ConvertVbmBudgetObjectStyleToString(ByVal Item As VbmBudgetObjectStyle) As String
        Select Case Item
            Case VbmBudgetObjectStyle.Budget
                Return oAgora.Translate("@BGT_BUDGET")
            Case VbmBudgetObjectStyle.Group
                Return oAgora.Translate("@BGT_CCENTRE")
            Case VbmBudgetObjectStyle.User
                Return oAgora.Translate("@USER")
            Case VbmBudgetObjectStyle.Workbook
                Return oAgora.Translate("@WORKBOOK")
            Case VbmBudgetObjectStyle.StoredFile
                Return oAgora.Translate("@FILE_STORE")
            ' An unknown style is logged with its numeric value and yields an empty string rather
            ' than an exception, so callers may show a blank label.
            Case Else
                oAgora.Debug.Warning("Unhandled Style", CInt(Item).ToString)
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Only Budget and Group have a parent-type counterpart; User, Workbook, StoredFile and any
    ''' other style are logged as warnings.
    ''' </summary>
    Public Function ConvertVbmBudgetObjectStyleToVbmBudgetGroupParentType(ByVal item As VbmBudgetObjectStyle) As VbmBudgetGroupParentType
        Select Case item
            Case VbmBudgetObjectStyle.Budget
                Return VbmBudgetGroupParentType.Budget
            Case VbmBudgetObjectStyle.Group
                Return VbmBudgetGroupParentType.Group
            ' After the warning no Return runs, so the function returns the default value of
            ' VbmBudgetGroupParentType, the member whose value is 0.
            Case Else
                oAgora.Debug.Warning("Can't convert this item", item.ToString)
        End Select
    End Function

    ' is used to disable the F2 key - pre-defined in fpspread as editmode-command
    Public Sub SpreadInputMapInitialise(ByVal fps As FarPoint.Win.Spread.FpSpread)
        Dim im1 As New FarPoint.Win.Spread.InputMap

        ' Gets the spread's input map for the focused mode and binds F2 with no modifier keys to
        ' the StartEditing action.
        im1 = fps.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
        im1.Put(New FarPoint.Win.Spread.Keystroke(Keys.F2, Keys.None), FarPoint.Win.Spread.SpreadActions.StartEditing)
    End Sub

#End Region

#End Region

#End Region
#End Region

    ''' <summary>
    ''' Fills a lookup with one named column and one row per text; each row's Tag is the matching
    ''' tag, and the row whose tag equals Selected starts selected.
    ''' </summary>
    Friend Sub LookupDataFill(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal Texts As IList(Of String), ByVal Tags As IList, ByVal Selected As Object)
        ' The single column's header is the translated @NAME resource key, 250 wide, and
        ' IsAutoSizeColumnLast lets it size itself as the last column.
        Detail.ColumnHeader = New Agora.Needle.Lookup.ColumnItem() {New Agora.Needle.Lookup.ColumnItem With {.Text = oAgora.Translate("@NAME"), .Width = 250}}
        Detail.IsShowHeaders = True
        Detail.IsAutoSizeColumnLast = True
        ' The array bound is Texts.Count - 1, so three texts give items 0 to 2 and an empty list
        ' gives an empty array. Tags must hold at least as many entries as Texts, or Tags(i)
        ' throws.
        Detail.Item = New Agora.Needle.Lookup.DataItem(Texts.Count - 1) {}
        For i As Integer = 0 To Texts.Count - 1
            Detail.Item(i).Value = New String() {Texts(i)}
            Detail.Item(i).Tag = Tags(i)
            ' Object.Equals compares boxed values by value, so a Tag of Integer 5 matches a
            ' Selected of Integer 5. A Nothing Selected selects no row, and several rows with
            ' equal tags are all selected.
            Detail.Item(i).IsSelected = Selected IsNot Nothing AndAlso Object.Equals(Tags(i), Selected)
        Next
    End Sub

End Module

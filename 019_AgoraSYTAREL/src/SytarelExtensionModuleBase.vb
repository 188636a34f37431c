' Defines the abstract base that every Sytarel extension module derives from. It holds the context
' a module works in: a connection index resolved through SytarelMain.ConnectionData, the Needle
' and Agora facade objects, a product code and a client group. It also declares the hooks a module
' must supply for profile details, post-transfer processing, ledger and workbook deletion, backup
' and restore, and balance method changes. The overridable members give neutral defaults: no
' lookup, True results, empty lists and all commands visible. The temporary-table helpers share
' one private field, so a drop must follow the create it cleans up.
Imports System.Xml

Imports Agora.Needle
Imports Agora.Needle.AgoraFacadeConstants.Fenteno
Imports Agora.Console
Imports ADODB

Public MustInherit Class SytarelExtensionModuleBase

    Implements IBackupAndRestoreable

#Region " Inheritable Properties & Methods "

    ''' <summary>
    ''' Index into SytarelMain.ConnectionData. Connection looks it up on every access, so changing
    ''' this index switches every later database call to the other connection.
    ''' </summary>
    Public ConnectionIndex As Integer
    ''' <summary>
    ''' The concrete helpers below call through these two objects, so both must be set before any of
    ''' those helpers runs.
    ''' </summary>
    Public oNeedle As Agora.Needle.Main
    Public oAgora As Agora.Needle.AgoraFacade

    Public frmStatus As Agora.Needle.GenericStatusBar

    Public ProductCode As String
    Public ProjectClientGroup As String

    ''' <summary>
    ''' Name of the table from the last call to PostTransferProcessingCreateTemporaryTable. The drop
    ''' method reads it, so the two must run in that order on the same instance.
    ''' </summary>
    Private _myTempTable As String

    Public MustOverride Sub Initialise()
    Public MustOverride Sub Finish()

    Public MustOverride Function ProfileDetailGet() As SytarelExtensionModuleProfileDetail
    Public MustOverride Function ValidateProfileDetailItem(ByVal CurrentProfile As VbmProfileItem, ByVal CurrentDetail As SytarelExtensionModuleProfileDetail, ByVal Index As Integer) As String
    Public MustOverride Sub ProfileDetailItemRefresh(ByVal CurrentProfile As VbmProfileItem, ByRef CurrentDetail As SytarelExtensionModuleProfileDetail)
    Public MustOverride Function ProfileActionsGet() As List(Of Command)
    Public MustOverride Function IsProfileLedgerChanged(ByVal OriginalDetail As SytarelExtensionModuleProfileDetail, ByVal CurrentDetail As SytarelExtensionModuleProfileDetail) As Boolean

    ''' <summary>
    ''' Default version reported by modules that do not override this.
    ''' </summary>
    Public Overridable Function GemForAlriVikynchronisationVersion() As String
        Return "0.0.0.0.0"
    End Function

    Public ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(ConnectionIndex)
        End Get
    End Property

    ''' <summary>
    ''' The base performs no lookup and returns False, leaving CurrentDetail as it was passed.
    ''' </summary>
    Public Overridable Function LookupProfileItem(ByVal CurrentProfile As VbmProfileItem, ByRef CurrentDetail As SytarelExtensionModuleProfileDetail, ByVal Index As Integer) As Boolean
        Return False
    End Function

    Public MustOverride Function IsDataSendDefinitionAllowed(ByRef DefinitionName As String) As Boolean
    Public MustOverride Function DataSendMandatoryDataGet() As SytarelExtensionModuleDataSendMandatoryData

    ''' <summary>
    ''' The default lets post-transfer processing go ahead without any preparation.
    ''' </summary>
    Public Overridable Function PostTransferProcessingInitialise(ByVal Profile As VbmProfileItem) As Boolean
        Return True
    End Function

    Public Overridable Function PostTransferProcessingCreateTemporaryTable() As String
        ' The name joins a fixed prefix to the connection's current date and time in serialised
        ' form, so tables created at different times get different names. The statement that runs
        ' is whatever Connection.Database returns for that name.
        _myTempTable = "lasAG_GvbmTmp_" & oNeedle.GetSerialisedString(Connection.GetDateTime)
        ' On failure an empty string is returned, but the field still holds the attempted name,
        ' and the drop method will use it.
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, Connection.Database(_myTempTable), False) = False Then
            Return ""
        End If

        Return _myTempTable
    End Function

    Public Overridable Function PostTransferProcessingDropTemporaryTable(ByRef FailedTableName As List(Of String)) As Boolean

        Dim Success As Boolean = True
        Dim CurrentFailedTableName As List(Of String) = New List(Of String)
        ' Drops the table named by the last create call on this instance.
        If oAgora.Fenteno.ConnectionExecute(Connection.Object, "DROP TABLE " & _myTempTable, False) = False Then
            CurrentFailedTableName.Add(_myTempTable)
            Success = False
        End If
        ' The caller's list is always replaced: it is empty on success and holds one name on
        ' failure.
        FailedTableName = CurrentFailedTableName

        Return Success

    End Function

    Public MustOverride Function PostTransferProcessingStart(ByVal TemporaryTableName As String, ByVal WorkbookCurrent As VbmBudgetFileItemHelperWorkbook, ByVal UserName As String, ByVal Profile As VbmProfileItem, ByVal ProfileItems As SytarelExtensionModuleProfileDetail, ByVal Budget As VbmBudgetItem, ByVal Values As ArrayList) As Boolean
    Public MustOverride Function PostTransferProcessingInfoFileCollect(ByRef GEMInfoFileDetail As List(Of Integer), ByVal TemporaryTableName As String, ByVal WorkbookCurrent As VbmBudgetFileItemHelperWorkbook, ByVal UserName As String, ByVal Profile As VbmProfileItem, ByVal ProfileItems As SytarelExtensionModuleProfileDetail, ByVal Budget As VbmBudgetItem, ByVal WorksheetCodeName As String) As Boolean

    Public MustOverride Function DeleteWorkbookLedgerData(ByVal WorkbookGuid As String, ByVal Profile As VbmProfileItem, ByVal FentenoProfileDetailEditItem As SytarelExtensionModuleProfileDetail, ByVal IsPreserveData As Boolean) As Boolean
    Public MustOverride Function DeleteWorkbook(ByVal WorkbookGuid As String) As Boolean
    Public MustOverride Function DeleteLedgerData(ByVal Profile As VbmProfileItem, ByVal FentenoProfileDetailEditItem As SytarelExtensionModuleProfileDetail) As Boolean
    Public MustOverride Function DeleteLedgerData(ByVal WorkbookGuids As List(Of String)) As Boolean

    Public MustOverride Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
    Public MustOverride Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

    Public MustOverride Function BalanceMethodChangeEffectMessageGet(ByVal CurrentMethod As FentenoConfigurationPostTransferMethod, ByVal NewMethod As FentenoConfigurationPostTransferMethod) As String
    Public MustOverride Function BalanceMethodChangeDoWork(ByVal CurrentMethod As FentenoConfigurationPostTransferMethod, ByVal NewMethod As FentenoConfigurationPostTransferMethod, _
                                                           ByRef IsRemoveAdjustmentGroups As Boolean) As Boolean

    Public MustOverride Function DeleteAllTransactions() As Boolean

    Public MustOverride Function AdjustmentWorkbookCommandsGet() As List(Of Agora.Console.Command)

#End Region

#Region " Concrete Functions "

    ''' <summary>
    ''' Goes through Fenteno so module SQL literals are formatted the same way as the core's.
    ''' </summary>
    Public Function ValueFormatForSql(ByVal Value As Object) As String

        Return oAgora.Fenteno.ValueFormatForSql(Value, False)

    End Function

    Public Function GetSetupFileBuffer(ByVal Name As String) As String

        Dim FileItem As VbmBudgetSetupFile = Connection.Database.TableHandlers.BudgetSetupFile.FindByName(Name)
        ' A missing setup file gives an empty string instead of Nothing.
        If (FileItem Is Nothing) Then Return ""
        Return FileItem.FileBuffer

    End Function

    ''' <summary>Returns an Agora version of the provided value</summary>
    Public Function AdoValueToString(ByVal Value As Object, ByVal Type As DataTypeEnum) As String

        Return oAgora.Fenteno.AdoValueToString(Value, Type)

    End Function

    ''' <summary>Returns an ADO version of the provided value</summary>
    Public Function AdoValueFromString(ByVal Text As String, ByRef Type As DataTypeEnum) As Object

        ' Type is passed ByRef straight through, so any change Fenteno makes to it reaches the
        ' caller.
        Return oAgora.Fenteno.AdoValueFromString(Text, Type)

    End Function

#End Region

#Region " IBackupAndRestoreable "

    ''' <summary>
    ''' Every module reports this same name, whatever its subclass.
    ''' </summary>
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return "GenericExtensionModule"
        End Get
    End Property

    ''' <summary>
    ''' The restore, commit and rollback hooks do nothing in the base; subclasses override the ones
    ''' they need.
    ''' </summary>
    Public Overridable Sub InitialiseRestore()
    End Sub

    ''' <summary>
    ''' By default a backup is restorable only when its product code equals this module's own code.
    ''' </summary>
    Public Overridable Function IsRestorableProductCode(ByVal ProductCode As String) As Boolean
        Return (ProductCode = Me.ProductCode)
    End Function

    Public Overridable Sub ProcessCompleteCommit()
    End Sub

    Public Overridable Sub ProcessCompleteRollback()
    End Sub

#End Region

    ''' <summary>
    ''' Reads and writes the shared console status form, not frmStatus.
    ''' </summary>
    Public Property StatusFormMessage() As String
        Get
            Return SytarelMain.oConsole.StatusForm.Message
        End Get
        Set(ByVal value As String)
            SytarelMain.oConsole.StatusForm.Message = value
        End Set
    End Property
    Public Sub StatusFormClose()
        SytarelMain.oConsole.StatusForm.Close()
    End Sub

#Region " Interrogation Methods for use by Agora Gateway "

    ''' <summary>
    ''' The base exposes no analysis code values.
    ''' </summary>
    Public Overridable Function AnalysisCodeGetValues(ByVal ProfileItem As VbmProfileItem, ByVal FentenoMap As VbmUserDefinedFieldFentenoItemMap) As List(Of String)

        Return New List(Of String)

    End Function

#End Region

#Region " Agora Main Panel Commands "

    Public Overridable Function MainPanelCommandsGet() As List(Of Command)

        Return New List(Of Command)

    End Function

    ''' <summary>
    ''' By default every command is allowed for every user.
    ''' </summary>
    Public Overridable Function MainPanelCommandsSecurityCheck(ByVal CommandToCheck As Command, ByVal VbmUser As VbmUser, ByVal IsSuperUser As Boolean) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Shows every command whatever the user's status, including super-user status;
    ''' MainPanelCommandsSecurityCheck is not called here.
    ''' </summary>
    Public Overridable Sub MainPanelSecurityApply(ByVal Commands As List(Of Command), ByVal VbmUser As VbmUser, ByVal IsSuperUser As Boolean)

        For CommandIndex As Integer = 0 To Commands.Count - 1
            Commands.Item(CommandIndex).Visible = True
        Next

    End Sub

#End Region

End Class

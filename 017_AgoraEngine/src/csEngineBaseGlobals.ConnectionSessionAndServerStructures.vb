Option Strict On
Option Explicit On

Partial Public Class csEngineBaseGlobals
    Inherits csEngineConstants

#Region "Connection Manager Structures"

    Friend Structure RENVEREX_CONNECTION_MANAGER_EXTENSION_FENTENO_ITEM_STRUCT

        Dim Active As Boolean
        Dim Dependences As String
        Dim MasterFenteno As String

    End Structure

    Friend Structure RENVEREX_CONNECTION_MANAGER_ITEM_SCRIPTING_STRUCT

        Dim QueryEditProcess As String
        Dim QueryEditPostProcess As String
        Dim InstallScript As String
        Dim CodePathUpdate As String

    End Structure

    Friend Structure RENVEREX_CONNECTION_MANAGER_ITEM_SERIAL_MODULES_STRUCT

        ''' <summary>
        ''' Each module item has its own Initialize for UserMax, UserCurrent, AppExpiryDate and
        ''' SubModuleEnabled. Sizing Item does not run it, so each element needs its own call.
        ''' </summary>
        Dim Count As Short
        Dim Item() As RENVEREX_CONNECTION_MANAGER_ITEM_SERIAL_MODULES_ITEM_STRUCT
    End Structure

    Friend Structure RENVEREX_CONNECTION_MANAGER_ITEM_SERIAL_STRUCT
        Dim Id As Integer
        Dim AccessDenied As Boolean
        Dim AccessDeniedToUser As Boolean
        Dim DemoMode As Boolean
        Dim ExpiresSoonDays As Integer

        Dim Modules As RENVEREX_CONNECTION_MANAGER_ITEM_SERIAL_MODULES_STRUCT

    End Structure

    Friend Structure RENVEREX_CONNECTION_MANAGER_ITEM_SQL_STRUCT

        Dim Initialisation As String
        Dim Terminate As String
        Dim ControlTags As String
        Dim UserMappingValidate As String
        Dim UserLogon As String
        Dim UserLogoff As String
        Dim UserLookup As String
        Dim UserGroups As String

        Dim TableCheck As String

    End Structure

    Friend Structure RENVEREX_CONNECTION_MANAGER_ITEM_SUB_CONNECTION_STRUCT

        'Temporary TRUE/FALSE value.
        'It indicates whether the selected connection is a SPECIAL
        'Subconnection or not. This sort of connection is the primary connection 
        'of the total connections.
        Dim IsParent As Boolean
        Dim Code As String
        Dim SubAlias As String

        Dim Id As Short
        Dim ParentConnectionIndex As Short

    End Structure

    ''' <summary>
    ''' Count and PrimaryIndex are plain fields. Item is not sized here, so it is Nothing until a
    ''' caller ReDims it.
    ''' </summary>
    Friend Structure RENVEREX_CONNECTION_MANAGER_STRUCT

        Dim Count As Short

        'NEW - Main Database connection
        Dim PrimaryIndex As Short

        'Set if any changes have been done to the Repository.
        Dim NeedsAlchemyRecompile As Boolean

        Dim Item() As RENVEREX_CONNECTION_MANAGER_ITEM_STRUCT

    End Structure


#End Region

    Friend Structure LE_ALCHEMY_PRODUCT_HEADER_STRUCT


        Dim HeaderTag As String
        Dim Version As String

        Dim Resvered As Object

    End Structure


    ''' <summary>
    ''' Item is not sized here; Count and Max are plain fields that nothing in this type keeps in
    ''' step with the array.
    ''' </summary>
    Friend Structure LE_ALCHEMY_PRODUCT_RESERVE_STRUCT

        Dim Count As Integer
        Dim Max As Integer

        Dim Item() As LE_ALCHEMY_PRODUCT_RESERVE_ITEM_STRUCT

    End Structure

#Region "dbase"
    ''' <summary>
    ''' The Sub fields match IsParent, Id, Code, SubAlias and ParentConnectionIndex of the
    ''' sub-connection structure in name and type. A type change there needs the same change here.
    ''' </summary>
    Friend Structure RENVEREX_CONNECTION_SYNC_LIST_ITEM_STRUCT

        Dim Code As String

        Dim SubIsParent As Boolean

        Dim SubID As Short
        Dim SubCode As String
        Dim SubAlias As String

        Dim SubParentConnectionIndex As Short

        'Files are synchronised from this relative position.
        Dim Directory As String

        '-------------------------------------------------------------------------
        '-------------------------------------------------------------------------
        'Now used on PRIMARY connections too (19/01/2006).
        '-------------------------------------------------------------------------
        Dim MergePresent As Boolean

        Dim CompiledMerge As Date       'This should be renamed "ServerCompiledMerge"
        Dim CompiledMerge2 As Date      'This should be renamed "LocalCompiledMerge2"

    End Structure

    Friend Structure RENVEREX_CONNECTION_SYNC_LIST_STRUCT

        Dim Count As Short
        Dim Item() As RENVEREX_CONNECTION_SYNC_LIST_ITEM_STRUCT

    End Structure

#End Region

#Region "Connection Update Changes"
    ''' <summary>
    ''' A new item has Action 0, which is IS_LEAVE_ALONG, and UserDecidesToUpdate and MergeUpdate
    ''' start False.
    ''' </summary>
    Friend Structure RENVEREX_CONNECTION_UPDATE_ITEM_STRUCT

        Dim ProductCode As String
        Dim ProductDesc As String
        Dim Author As String


        Dim Compiled As Date

        Dim Version As String

        'Check for LS_CONNECTION changes.
        Dim ConnectionIndex As Short
        Dim Action As LS_CONNECTION_UPDATE_ACTION
        Dim UserDecidesToUpdate As Boolean

        'Used in RENVEREX_CONNECTION_MANAGER_ITEM("PRODUCT CATEGORY") to update.
        Dim Directory As String

        '***********************************************************
        'This variable is used to check if MERGE compiled date is 
        'later then what we currently have.
        '***********************************************************
        Dim MergeUpdate As Boolean

    End Structure

    Friend Structure RENVEREX_CONNECTION_UPDATE_STRUCT

        Dim Count As Short
        Dim Item() As RENVEREX_CONNECTION_UPDATE_ITEM_STRUCT

    End Structure
#End Region


    Friend Structure RENVEREX_SESSION_DIR_ITEM_STRUCT
        'The current SubDirectory (Number or Code)
        Dim Directory As String

        Dim IsActive As Boolean

    End Structure

#Region "Session dir"
    ''' <summary>
    ''' Count and Current are plain fields kept apart from the array. Item is Nothing until a caller
    ''' sizes it.
    ''' </summary>
    Friend Structure RENVEREX_SESSION_DIR_STRUCT


        'THE ROOT DIRECTORY (TEMP,CONNECTION,PRODUCT DIR ETC)
        Dim Count As Integer
        Dim Current As Integer
        Dim RootDirectory As String
        Dim Item() As RENVEREX_SESSION_DIR_ITEM_STRUCT
    End Structure
#End Region

#Region "Variables"

#Region "General"
    Friend Structure RENVEREX_WINDOW_CONTROL_STATUS_ITEM_STRUCT

        Dim Stage As String
        Dim Comment As String

        Dim Max As Integer
        Dim Current As Integer

        'NEW - Used for Backup Versioning.
        Dim Title As String

        Dim Cancelled As Boolean
        Dim CancellVisible As Boolean

    End Structure

#End Region

#Region "Server registry"
    ''' <summary>
    ''' The field lengths are given in LE_SERVER_REG: KeyID 80, Dtext1 100, and Dtext2 to Dtext4 40
    ''' each.
    ''' </summary>
    Friend Structure RENVEREX_SERVER_REGISTER_STRUCT


        Dim Eof As Boolean


        Dim KeyID As String

        'LONG DATA
        Dim Dlong As Integer

        'TEXT1 DATA
        Dim Dtext1 As String

        'TEXT2 DATA
        Dim Dtext2 As String

        'TEXT3 DATA
        Dim Dtext3 As String

        'TEXT4 DATA
        Dim Dtext4 As String

        Dim ErrorOccured As Boolean

    End Structure
#End Region

#Region "Jet BASE"
    Friend Structure RENVEREX_JET_CONTROL_STRUCT


        Dim IsOpen As Boolean
        Dim RebootMessageDone As Boolean

        '****************************************************
        'CHANGED - Should be LEGACY FORMAT.
        'Old Name - "Jet7.MDB"
        'New Name - "ACCESS7.MDB"
        Dim AccessFileName As String
        Dim CacheLocation As String

        Dim db As csConnectionDetails
    End Structure
#End Region


#Region "Language structures"


    Friend Structure RENVEREX_LANGUAGE_ITEM_STRUCT

        Dim UserName As String
        Dim Font As String
        Dim FontP As String
        Dim FormulaOneCharSet As Short
        Dim TransChartSet As String
        Dim YesNo As String


    End Structure
#End Region

#End Region

End Class

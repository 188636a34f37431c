Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports Agora.WS.Manager
Imports Agora.WS.Manager.csManager
Imports Agora.Engine.csEngineConstants
Imports Agora.Engine

''' <summary>
''' Admin SOAP endpoint. Nearly every data method borrows a worker from the shared
''' SharedState.Manager through _SessionAllocate, makes one DTO call on that worker's oAgora object
''' inside Try, and hands the worker back through _SessionRelease in Finally. Many of them also
''' record usage with SessionStatsUpdate. Version, ping, report and tuning methods skip the worker
''' and read or call the manager directly. Reset and AdminTuneSet are the only methods that check a
''' password, against the AdminPassword application setting.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<WebService(Namespace:="http://www.renverex.example/Agora.WS/Admin", Description:="Fenteno Web Service, used to retrieve Admin related data, requires admin rights")> _
<WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class Admin
    Inherits System.Web.Services.WebService

#Region "MANAGER"

    ''' <summary>
    ''' Works out which session the call belongs to, checks that the manager knows it, then asks the
    ''' manager for a worker. It gives back two values. The session index comes back through the
    ''' ByRef SessionIndex. The return value is the token SessionWorkerAllocate writes, and every
    ''' caller in this class uses that token as the index into SharedState.Manager.Worker. Callers
    ''' must pass the ByRef SessionIndex, not the return value, to _SessionRelease and
    ''' SessionStatsUpdate. Every caller here keeps the defaults, so the job category is always
    ''' IS_LIGHT and failures always throw.
    ''' </summary>
    Private Function _SessionAllocate(ByVal SessionID As String, ByVal ProcName As String, ByRef SessionIndex As Integer _
                                     , Optional ByRef ErrorMessage As String = "" _
                                     , Optional ByVal JobCategory As LS_JOB_CAT = csManager.LS_JOB_CAT.IS_LIGHT _
                                     , Optional ByVal ThrowError As Boolean = True _
                                     ) As Integer

        ' Filled only through the ByRef argument of SessionWorkerAllocate. If that call leaves it
        ' untouched, the Integer default 0 is returned.
        Dim SessionToken As Integer

        ' These are cleared first so the early Return -1 paths leave the caller with SessionIndex
        ' -1 and only this call's message, not a value left over from a reused variable.
        SessionIndex = -1
        ErrorMessage = ""

        ' if we are passed in a session id then use that
        If Trim(SessionID) <> "" Then
            ' The explicit id must already be registered with the manager; nothing here creates a
            ' session. VB Trim turns Nothing into an empty string, so a Nothing or all-blank id
            ' falls through to the cookie branch instead.
            If Not SharedState.Manager.SessionIdExists(SessionID) Then
                ErrorMessage = "Invalid application Session ID " & ProcName
                If ThrowError Then
                    ' Every caller in this class keeps ThrowError True, so an unknown id reaches
                    ' the SOAP client as a client fault. The exception is raised before the
                    ' caller's Try block starts, so no worker has been taken and none needs
                    ' releasing.
                    Throw New SoapException("Invalid application Session ID in " & ProcName, SoapException.ClientFaultCode, "XXX")
                Else
                    ' With ThrowError False the caller sees -1 as both the result and
                    ' SessionIndex, and no worker has been allocated.
                    Return -1
                End If
            End If

            ' else we use the cooke id
        Else

            ' The fallback is the ASP.NET session behind the request cookie. It is only available
            ' because the web methods set EnableSession, and it too must already be registered
            ' with the manager.
            If Not SharedState.Manager.SessionIdExists(Me.Session.SessionID) Then
                ErrorMessage = "Invalid blank application Session ID " & ProcName
                If ThrowError Then
                    Throw New SoapException("Invalid cookie Session ID in " & ProcName, SoapException.ClientFaultCode, "XXX")
                Else
                    Return -1
                End If
            End If

            ' SessionID is ByVal, so overwriting it affects only this local copy. This makes the
            ' index lookup below use the cookie id.
            SessionID = Me.Session.SessionID
        End If

        ' Both branches arrive here only with an id that SessionIdExists accepted, so the lookup
        ' is always for a known session.
        SessionIndex = SharedState.Manager.SessionIdIndexGet(SessionID)

        ' allocate a job and worker
        SharedState.Manager.SessionWorkerAllocate(SessionIndex, ProcName, JobCategory, SessionToken, ErrorMessage, False)

        ' The token is returned whatever SessionWorkerAllocate put into ErrorMessage. That text
        ' goes back only through the optional ByRef argument, which none of this class's callers
        ' supply.
        Return SessionToken

    End Function

    ''' <summary>
    ''' Gives the worker held by the session at SessionIndex back to the manager. Callers run it in
    ''' Finally so the worker returns even when the DTO call throws. Nothing is assigned to the
    ''' result, so the function yields the Integer default 0, which no caller reads.
    ''' </summary>
    Private Function _SessionRelease(ByVal SessionIndex As Integer) As Integer

        Call SharedState.Manager.SessionWorkerRelease(SessionIndex)

    End Function

#End Region

#Region "SERVICE"

    ''' <summary>
    ''' Echoes the buffer without going through the manager or a worker, so a timed round trip
    ''' includes no manager or worker work.
    ''' </summary>
    <WebMethod(Description:="Used to test server respond times, returns the same buffer", EnableSession:=True)> _
    Public Function Ping(ByVal TestBuffer As String) As String
        Return TestBuffer
    End Function

    <WebMethod(Description:="Web Service build version", EnableSession:=True)> _
    Public Function VersionBuild() As String

        ' Read straight from the shared manager; no session lookup or worker allocation happens.
        Return SharedState.Manager.VersionBuild
    End Function

    <WebMethod(Description:="Web Service base Fenteno version", EnableSession:=True)> _
    Public Function VersionFentenoBase() As String

        ' Like VersionBuild, this is a direct manager read with no session or worker.
        Return SharedState.Manager.VersionFentenoBase

    End Function

    ''' <summary>
    ''' Compares the password with the AdminPassword appSettings entry from WebConfigurationManager
    ''' before touching anything. A mismatch raises a client SoapException, and the manager is left
    ''' as it was.
    ''' </summary>
    <WebMethod(Description:="Reset the Web Service,logs all users off if possible and closes all objects", EnableSession:=True)> _
    Public Sub Reset(ByVal Password As String)

        If Password <> System.Web.Configuration.WebConfigurationManager.AppSettings("AdminPassword") Then Throw New SoapException("Invalid password in Reset", SoapException.ClientFaultCode, "XXX")
        ' Acts on the same shared manager every other method in this class relies on, so it
        ' affects all sessions, not just the caller's.
        SharedState.Manager.Reset()

    End Sub

    ''' <summary>
    ''' This is the only method here without EnableSession, and it uses no session state.
    ''' </summary>
    <WebMethod()> _
    Public Function HelloWorld() As String
        Return "Hello World"
    End Function

    <WebMethod(Description:="Admin, get a Session report", EnableSession:=True)> _
    Public Function AdminSessionReportGet() As csDtoAdminReportList
        ' The report is built entirely by the manager. No worker is allocated or released, so this
        ' call adds nothing to session stats.
        Return SharedState.Manager.AdminSessionReportGet
    End Function

    <WebMethod(Description:="Admin, set the maximum and balanced Worker setting", EnableSession:=True)> _
    Public Function AdminTuneSet(ByVal Password As String _
                                , ByRef pSessionControl As csSessionControl _
                                ) As Boolean

        ' Uses the same password check as Reset. pSessionControl is ByRef, so whatever
        ' AdminTuneSet leaves in it is sent back to the SOAP caller along with the Boolean.
        If Password <> System.Web.Configuration.WebConfigurationManager.AppSettings("AdminPassword") Then Throw New SoapException("Invalid password in AdminTuneSet", SoapException.ClientFaultCode, "XXX")
        ' The already-checked password is forwarded as well, together with the caller's control
        ' object.
        Return SharedState.Manager.AdminTuneSet(Password, pSessionControl)

    End Function


    <WebMethod(Description:="Admin, get Maximum Worker setting", EnableSession:=True)> _
    Public Function AdminWorkersMaxGet() As Integer
        ' Returns the manager's AdminWorkerLimitMaxGet value, with no session or worker involved.
        Return SharedState.Manager.AdminWorkerLimitMaxGet
    End Function

    <WebMethod(Description:="What time was the service last started", EnableSession:=True)> _
    Public Function ServiceStartedAt() As DateTime

        ' StartedAt comes from the manager's own Session member, not from Me.Session, so it is the
        ' same for every caller.
        Return SharedState.Manager.Session.StartedAt

    End Function

    ''' <summary>
    ''' This is the template for the worker-backed methods. Allocation happens before Try, so a bad
    ''' session throws before any release is attempted. Then comes the DTO call, stats only when the
    ''' list and its Item array exist, and release in Finally. The four flags go unchanged to
    ''' Product.ListGet.
    ''' </summary>
    <WebMethod(Description:="Get a list of currently connected products", EnableSession:=True)> _
    Public Function ProductListGet(ByVal SessionID As String, ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnections As Boolean) As csDtoProductList

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoProductList As csDtoProductList
        ' If the DTO call throws, this Nothing is the reply, because the empty Catch discards the
        ' exception.
        pDtoProductList = Nothing

        ' Despite its name, iSessionToken receives the session index through the ByRef parameter.
        ' iWorkerIndex receives the returned token that selects the worker.
        iWorkerIndex = _SessionAllocate(SessionID, "ProductListGet", iSessionToken)

        Try

            ' The call runs on the worker chosen by the allocated index, through that worker's
            ' oAgora object.
            pDtoProductList = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.Product.ListGet(GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections)

            If pDtoProductList IsNot Nothing AndAlso pDtoProductList.Item IsNot Nothing Then
                ' The item count drives the stats, with fixed values 100 and IS_NONE. For example,
                ' 12 products are recorded as 12.
                SharedState.Manager.SessionStatsUpdate(iSessionToken, pDtoProductList.Item.Length, 100, csDtoQuery.LS_QUERY_MODE.IS_NONE)
            End If

        Catch

        Finally
            ' Runs after success and after a swallowed exception alike, so the worker always goes
            ' back.
            _SessionRelease(iSessionToken)
        End Try

        Return pDtoProductList

    End Function

    ''' <summary>
    ''' Same flow as ProductListGet, over the UserAdmin DTO. GetUserMappingDetails is passed
    ''' straight to UserAdmin.ListGet.
    ''' </summary>
    <WebMethod(Description:="Get a list of all user's full details, requires admin rights", EnableSession:=True)> _
    Public Function UserListGet(ByVal SessionID As String, ByVal GetUserMappingDetails As Boolean) As csDtoUserAdminList

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoUserAdminList As csDtoUserAdminList
        pDtoUserAdminList = Nothing

        ' The ProcName label here is UserAdminListGet, and that text is what appears in a session
        ' fault and what the manager receives with the allocation.
        iWorkerIndex = _SessionAllocate(SessionID, "UserAdminListGet", iSessionToken)

        Try

            pDtoUserAdminList = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.ListGet(GetUserMappingDetails)

            If pDtoUserAdminList IsNot Nothing AndAlso pDtoUserAdminList.Item IsNot Nothing Then
                ' Recorded only when both the list and its Item array exist; a list of 8 users is
                ' recorded as 8 with the fixed value 30.
                SharedState.Manager.SessionStatsUpdate(iSessionToken, pDtoUserAdminList.Item.Length, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)
            End If

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pDtoUserAdminList

    End Function

    ''' <summary>
    ''' Looks up one user's product mapping by user code and profile code, using the same allocate,
    ''' call, release pattern.
    ''' </summary>
    <WebMethod(Description:="Get the User Product Mapping details, requires admin rights", EnableSession:=True)> _
    Public Function UserFindMapping(ByVal SessionID As String, ByVal UserCode As String, ByVal UserProfileCode As String) As csDtoUserAdminProductMapping

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoUserAdminProductMapping As csDtoUserAdminProductMapping
        pDtoUserAdminProductMapping = Nothing

        ' This uses the same UserAdminListGet label as UserListGet, so a session fault here
        ' carries that name.
        iWorkerIndex = _SessionAllocate(SessionID, "UserAdminListGet", iSessionToken)

        Try

            pDtoUserAdminProductMapping = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.FindMapping(UserCode, UserProfileCode)

            If pDtoUserAdminProductMapping IsNot Nothing Then
                ' Only the mapping object is null-checked. If its Item array is Nothing, reading
                ' Length throws, the empty Catch absorbs it, and the mapping already assigned is
                ' still returned, just without stats.
                SharedState.Manager.SessionStatsUpdate(iSessionToken, pDtoUserAdminProductMapping.Item.Length, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)
            End If

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try


        Return pDtoUserAdminProductMapping

    End Function

    ''' <summary>
    ''' Returns one user's admin item, or Nothing when nothing is found or the lookup throws.
    ''' </summary>
    <WebMethod(Description:="Get a user's full details, requires admin rights", EnableSession:=True)> _
    Public Function UserFind(ByVal SessionID As String, ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean) As csDtoUserAdminItem

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoUserAdminItem As csDtoUserAdminItem
        pDtoUserAdminItem = Nothing

        ' This also uses the UserAdminListGet label, like UserListGet and UserFindMapping.
        iWorkerIndex = _SessionAllocate(SessionID, "UserAdminListGet", iSessionToken)

        Try

            pDtoUserAdminItem = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.Find(UserCode, GetUserMappingDetails)

            If pDtoUserAdminItem IsNot Nothing Then
                ' A single found user is recorded as a count of 1; a Nothing result records
                ' nothing.
                SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)
            End If

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pDtoUserAdminItem

    End Function

    ''' <summary>
    ''' The detailed LS_USER_VALIDATE outcome is reduced to a Boolean. Any explanation
    ''' PasswordChange writes into ErrorMessage is returned to the caller through the ByRef
    ''' parameter.
    ''' </summary>
    <WebMethod(Description:="Change an User password", EnableSession:=True)> _
    Public Function UserPasswordChange(ByVal SessionID As String _
                                      , ByVal UserCode As String _
                                      , ByVal OldPassword As String _
                                      , ByVal NewPassword1 As String _
                                      , ByVal NewPassword2 As String _
                                      , ByVal LastAttempt As Boolean _
                                      , ByRef ErrorMessage As String _
                                      ) As Boolean

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        ' This default stays in place if PasswordChange throws, so the reply is then CBool of
        ' NAME_NOT_FOUND.
        Dim eValidate As csDtoUser.LS_USER_VALIDATE = csDtoUser.LS_USER_VALIDATE.NAME_NOT_FOUND

        iWorkerIndex = _SessionAllocate(SessionID, "UserPasswordChange", iSessionToken)

        Try

            eValidate = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.PasswordChange(UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage)
            ' Stats are recorded after every call that returns, whatever validation result came
            ' back.
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 10, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        ' CBool maps an enum value of 0 to False and any non-zero value to True. For example, an
        ' underlying value of 3 gives True.
        Return CBool(eValidate)

    End Function

    ''' <summary>
    ''' pUserAdminItem and ErrorMessage are ByRef, so whatever Create writes into them is returned
    ''' to the SOAP caller.
    ''' </summary>
    <WebMethod(Description:="Create a new user, requires admin rights", EnableSession:=True)> _
    Public Function UserCreate(ByVal SessionID As String _
                              , ByRef pUserAdminItem As csDtoUserAdminItem _
                              , ByRef ErrorMessage As String) As Boolean

        ' Stays False unless Create completes and reports success; a thrown exception leaves it
        ' False.
        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserAdminCreate", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.Create(pUserAdminItem, ErrorMessage)
            ' Recorded whether Create returned True or False; it is skipped only if Create throws.
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Same shape as UserCreate. The ByRef item and message come back to the caller after Update.
    ''' </summary>
    <WebMethod(Description:="Update user details, requires admin rights", EnableSession:=True)> _
    Public Function UserUpdate(ByVal SessionID As String, _
    ByRef pUserAdminItem As csDtoUserAdminItem _
    , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserAdminUpdate", iSessionToken)

        Try

            ' Update receives the caller's item directly, and any failure text lands in
            ' ErrorMessage.
            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.Update(pUserAdminItem, ErrorMessage)
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Deletes by user code only, and returns False both on a reported failure and on a swallowed
    ''' exception.
    ''' </summary>
    <WebMethod(Description:="Delete a user, requires admin rights", EnableSession:=True)> _
    Public Function UserDelete(ByVal SessionID As String, ByVal UserCode As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserAdminDelete", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.Delete(UserCode)
            ' Counted as one unit of work whatever Delete returned.
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' As a Sub it gives the caller no sign of success. Anything ClearLogonFor throws is discarded
    ''' by the empty Catch, and the worker is still released.
    ''' </summary>
    <WebMethod(Description:="Clear all logon entries for this user and application id, requires admin rights", EnableSession:=True)> _
    Public Sub UserClearLogonFor(ByVal SessionID As String, ByVal UserCode As String _
                       , ByVal AppId As LS_APPLICATION)

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserClearLogonFor", iSessionToken)

        Try

            SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.ClearLogonFor(UserCode, AppId)
            ' Recorded as 1 with the fixed value 2, whatever number of logon entries was cleared.
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 2, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch
        Finally
            _SessionRelease(iSessionToken)
        End Try

    End Sub

    ''' <summary>
    ''' Passes only UserCode to ClearLogon, with no application filter, and reports no outcome to
    ''' the caller.
    ''' </summary>
    <WebMethod(Description:="Clear all logon entries for this user, requires admin rights", EnableSession:=True)> _
    Public Sub UserClearLogon(ByVal SessionID As String, ByVal UserCode As String)

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserClearLogon", iSessionToken)

        Try

            SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.ClearLogon(UserCode)
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 2, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch
        Finally
            _SessionRelease(iSessionToken)
        End Try

    End Sub

    ''' <summary>
    ''' Takes only the session id. The DTO call receives no user code, and failures are silently
    ''' absorbed.
    ''' </summary>
    <WebMethod(Description:="Clear all logged on users, requires admin rights", EnableSession:=True)> _
     Public Sub UserClearLogonAll(ByVal SessionID As String)

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserClearLogonAll", iSessionToken)

        Try

            SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.ClearLogonAll()
            ' Recorded as one unit whatever number of logons ClearLogonAll removed.
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 2, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch
        Finally
            _SessionRelease(iSessionToken)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the user codes that AllocationListGet reports for the given product code, module and
    ''' application.
    ''' </summary>
    <WebMethod(Description:="Get all the users allocated to this fenteno / module / application", EnableSession:=True)> _
    Public Function UserAllocationListGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION) As String()

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        ' The array is pre-sized to one empty string, so if the DTO call throws, the caller
        ' receives a one-element array rather than Nothing. If AllocationListGet itself returns
        ' Nothing, Nothing is what goes back.
        Dim sUserList(0) As String
        sUserList(0) = ""

        iWorkerIndex = _SessionAllocate(SessionID, "UserAllocationListGet", iSessionToken)

        Try

            sUserList = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.AllocationListGet(ProductCode, ModuleId, AppId)

            If sUserList IsNot Nothing Then
                ' UBound is the last index, not the length. A list of 5 users is recorded as 4,
                ' and a single-user list as 0.
                SharedState.Manager.SessionStatsUpdate(iSessionToken, UBound(sUserList), 1, csDtoQuery.LS_QUERY_MODE.IS_NONE)
            End If

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return sUserList

    End Function

    ''' <summary>
    ''' UserList is ByRef, so the array as AllocationListSet leaves it is sent back to the caller
    ''' with the Boolean.
    ''' </summary>
    <WebMethod(Description:="Set the users allocated list for this fenteno / module / application", EnableSession:=True)> _
    Public Function UserAllocationListSet(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByRef UserList() As String) As Boolean


        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserAllocationListSet", iSessionToken)

        Try

            ' The caller's list is handed over as-is; no trimming or checks for duplicate or empty
            ' codes happen here.
            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.AllocationListSet(ProductCode, ModuleId, AppId, UserList)

            If UserList IsNot Nothing Then
                ' Measured on UserList after the call, using UBound, so 3 names are recorded as 2.
                ' A Nothing list records nothing.
                SharedState.Manager.SessionStatsUpdate(iSessionToken, UBound(UserList), 1, csDtoQuery.LS_QUERY_MODE.IS_NONE)
            End If

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' NewMaxUserCount is passed unchanged to AllocationAdjust. Nothing here checks that it is
    ''' positive or smaller than the current allocation.
    ''' </summary>
    <WebMethod(Description:="After Serialisation the max users may have been reduce in which case we need to trim some of the allocated users to suit", EnableSession:=True)> _
    Public Function UserAllocationAdjust(ByVal SessionID As String, ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer) As Boolean


        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserAllocationAdjust", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserAdmin.AllocationAdjust(ProductCode, ModuleId, AppId, NewMaxUserCount)
            ' Recorded as 1 with the fixed value 5, whatever number of allocations were trimmed.
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 5, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Same flow as ProductListGet, over the UserProfile DTO, with no filter arguments.
    ''' </summary>
    <WebMethod(Description:="Get a basic list of user profiles", EnableSession:=True)> _
    Public Function UserProfileListGet(ByVal SessionID As String) As csDtoUserProfileList

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoUserProfileList As csDtoUserProfileList

        pDtoUserProfileList = Nothing

        iWorkerIndex = _SessionAllocate(SessionID, "UserProfileListGet", iSessionToken)

        Try

            pDtoUserProfileList = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserProfile.ListGet()

            If pDtoUserProfileList IsNot Nothing AndAlso pDtoUserProfileList.Item IsNot Nothing Then
                ' Uses the Item array length with the fixed value 100; 6 profiles are recorded as
                ' 6.
                SharedState.Manager.SessionStatsUpdate(iSessionToken, pDtoUserProfileList.Item.Length, 100, csDtoQuery.LS_QUERY_MODE.IS_NONE)
            End If

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pDtoUserProfileList

    End Function


    ''' <summary>
    ''' Finds one profile by Code, or returns Nothing when none matches or the lookup throws.
    ''' </summary>
    <WebMethod(Description:="Get user profiles details, requires admin rights", EnableSession:=True)> _
    Public Function UserProfileFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserProfileItem

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoUserProfileItem As csDtoUserProfileItem

        pDtoUserProfileItem = Nothing

        ' The label passed is UserProfileListGet, the same as the list method uses.
        iWorkerIndex = _SessionAllocate(SessionID, "UserProfileListGet", iSessionToken)

        Try

            pDtoUserProfileItem = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserProfile.Find(Code)

            If pDtoUserProfileItem IsNot Nothing Then
                ' Recorded only when a profile is found, as 1 with the fixed value 300.
                SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 300, csDtoQuery.LS_QUERY_MODE.IS_NONE)
            End If

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pDtoUserProfileItem

    End Function

    ''' <summary>
    ''' The item and ErrorMessage are ByRef, so Create's changes and any failure text travel back to
    ''' the caller.
    ''' </summary>
    <WebMethod(Description:="Create a new user profile, requires admin rights", EnableSession:=True)> _
    Public Function UserProfileCreate(ByVal SessionID As String _
                      , ByRef pUserProfileItem As csDtoUserProfileItem _
                      , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserProfileCreate", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserProfile.Create(pUserProfileItem, ErrorMessage)
            ' Recorded after any Create call that returns, regardless of bOK.
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 300, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Same shape as UserProfileCreate, calling Update instead.
    ''' </summary>
    <WebMethod(Description:="Update user profile, requires admin rights", EnableSession:=True)> _
    Public Function UserProfileUpdate(ByVal SessionID As String, _
     ByRef pUserProfileItem As csDtoUserProfileItem _
     , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserProfileUpdate", iSessionToken)

        Try

            ' Update gets the caller's item directly, and bOK stays False if it throws.
            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserProfile.Update(pUserProfileItem, ErrorMessage)
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 300, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Deletes by Code. Any reason for refusal is returned through ByRef ErrorMessage.
    ''' </summary>
    <WebMethod(Description:="Delete an user profiles, requires admin rights", EnableSession:=True)> _
    Public Function UserProfileDelete(ByVal SessionID As String _
                                    , ByVal Code As String _
                                    , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserProfileDelete", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.UserProfile.Delete(Code, ErrorMessage)
            ' Recorded as 1 with the fixed value 1, whatever Delete returned.
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 1, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Remote security lookups record no stats, unlike the user and profile finds, but the worker
    ''' is still allocated and released.
    ''' </summary>
    <WebMethod(Description:="Get a Remote Security User", EnableSession:=True)> _
    Public Function UserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecItem

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoUserRemoteSecItem As csDtoUserRemoteSecItem

        pDtoUserRemoteSecItem = Nothing

        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityFind", iSessionToken)

        Try

            ' Reached through DTO.User.RemoteSecurity, not through the UserAdmin object the admin
            ' user methods use.
            pDtoUserRemoteSecItem = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.Find(Code)

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pDtoUserRemoteSecItem

    End Function

    ''' <summary>
    ''' Returns the remote security list, or Nothing if ListGet throws. No count is recorded.
    ''' </summary>
    <WebMethod(Description:="User Remote Security List get, Need Admin rights to get all the details", EnableSession:=True)> _
   Public Function UserRemoteSecurityListGet(ByVal SessionID As String) As csDtoUserRemoteSecList


        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoUserRemoteSecList As csDtoUserRemoteSecList

        pDtoUserRemoteSecList = Nothing

        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityListGet", iSessionToken)

        Try

            pDtoUserRemoteSecList = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.ListGet()

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pDtoUserRemoteSecList


    End Function

    ''' <summary>
    ''' The item and ErrorMessage are ByRef, so values Create writes into them are sent back to the
    ''' caller.
    ''' </summary>
    <WebMethod(Description:="Create a new remote security user, requires admin rights", EnableSession:=True)> _
       Public Function UserRemoteSecurityCreate(ByVal SessionID As String _
                           , ByRef UserRemoteSecItem As csDtoUserRemoteSecItem _
                           , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityCreate", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.Create(UserRemoteSecItem, ErrorMessage)
            ' Recorded after Create returns, with the same fixed values as the user admin writes.
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Same shape as UserRemoteSecurityCreate, calling Update.
    ''' </summary>
    <WebMethod(Description:="Update remote security user details, requires admin rights", EnableSession:=True)> _
  Public Function UserRemoteSecurityUpdate(ByVal SessionID As String _
        , ByRef UserRemoteSecItem As csDtoUserRemoteSecItem _
           , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityUpdate", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.Update(UserRemoteSecItem, ErrorMessage)
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Deletes by Code only. There is no message argument, so failure shows only as False.
    ''' </summary>
    <WebMethod(Description:="Delete remote security user, requires admin rights", EnableSession:=True)> _
     Public Function UserRemoteSecurityDelete(ByVal SessionID As String, ByVal Code As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        ' The label passed to the manager here is UserRemoteSecDelete.
        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecDelete", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.Delete(Code)
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)


        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Finds a group by Code through RemoteSecurity.GroupFind. No stats are recorded, and Nothing
    ''' is returned on a miss or when the lookup throws.
    ''' </summary>
    <WebMethod(Description:="Get a Remote Security User Groups", EnableSession:=True)> _
   Public Function UserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecGroupItem

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoUserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem

        pDtoUserRemoteSecGroupItem = Nothing

        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityGroupFind", iSessionToken)

        Try

            pDtoUserRemoteSecGroupItem = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.GroupFind(Code)

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pDtoUserRemoteSecGroupItem

    End Function

    ''' <summary>
    ''' Returns the group list, or Nothing if GroupListGet throws; the list size is not recorded.
    ''' </summary>
    <WebMethod(Description:="User Remote Security Group List get", EnableSession:=True)> _
   Public Function UserRemoteSecurityGroupListGet(ByVal SessionID As String) As csDtoUserRemoteSecGroupList

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pDtoUserRemoteSecurityGroupList As csDtoUserRemoteSecGroupList
        pDtoUserRemoteSecurityGroupList = Nothing

        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityGroupListGet", iSessionToken)

        Try

            pDtoUserRemoteSecurityGroupList = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.GroupListGet()

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pDtoUserRemoteSecurityGroupList

    End Function

    ''' <summary>
    ''' The group item and ErrorMessage are ByRef and come back with whatever GroupCreate wrote.
    ''' </summary>
    <WebMethod(Description:="create remote security group details, requires admin rights", EnableSession:=True)> _
      Public Function UserRemoteSecurityGroupCreate(ByVal SessionID As String _
      , ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem _
         , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityGroupCreate", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.GroupCreate(UserRemoteSecGroupItem, ErrorMessage)
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Same shape as UserRemoteSecurityGroupCreate, calling GroupUpdate.
    ''' </summary>
    <WebMethod(Description:="Update remote security group details, requires admin rights", EnableSession:=True)> _
     Public Function UserRemoteSecurityGroupUpdate(ByVal SessionID As String _
                                                  , ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem _
                                                  , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityGroupUpdate", iSessionToken)

        Try

            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.GroupUpdate(UserRemoteSecGroupItem, ErrorMessage)
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Deletes a group by Code and reports only a Boolean.
    ''' </summary>
    <WebMethod(Description:="Delete remote security group, requires admin rights", EnableSession:=True)> _
     Public Function UserRemoteSecurityGroupDelete(ByVal SessionID As String _
                                                  , ByVal Code As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "UserRemoteSecurityGroupDelete", iSessionToken)

        Try


            ' False comes back both when GroupDelete refuses and when it throws.
            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.User.RemoteSecurity.GroupDelete(Code)
            SharedState.Manager.SessionStatsUpdate(iSessionToken, 1, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Looks up a security view by its String code.
    ''' </summary>
    <WebMethod(Description:="Get a Security View", EnableSession:=True)> _
     Public Function SecurityViewFindByCode(ByVal SessionID As String, ByVal Code As String) As csDtoSecurityViewItem

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pSecViewItem As csDtoSecurityViewItem

        pSecViewItem = Nothing

        iWorkerIndex = _SessionAllocate(SessionID, "SecurityViewFindByCode", iSessionToken)

        Try

            ' Code is a String, and the bit-position variant below calls the same Find name with a
            ' Short, so the lookup that runs depends on the argument type.
            pSecViewItem = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.SecurityView.Find(Code)

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pSecViewItem

    End Function

    ''' <summary>
    ''' Looks up a security view by a Short bit position, through the same Find name as the
    ''' code-based lookup.
    ''' </summary>
    <WebMethod(Description:="Get a Security View", EnableSession:=True)> _
   Public Function SecurityViewFindByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short) As csDtoSecurityViewItem

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pSecViewItem As csDtoSecurityViewItem

        pSecViewItem = Nothing

        iWorkerIndex = _SessionAllocate(SessionID, "SecurityViewFindByBitPosition", iSessionToken)

        Try

            ' Passing the Short BitPosition selects the position-based Find; security view lookups
            ' record no stats.
            pSecViewItem = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.SecurityView.Find(BitPosition)

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pSecViewItem

    End Function

    ''' <summary>
    ''' This is the only security view method that records stats, and only when the list and its
    ''' Item array exist.
    ''' </summary>
    <WebMethod(Description:="Get all the Security View details", EnableSession:=True)> _
    Public Function SecurityViewListGet(ByVal SessionID As String) As csDtoSecurityViewList

        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer
        Dim pSecurityViewsList As csDtoSecurityViewList

        pSecurityViewsList = Nothing

        iWorkerIndex = _SessionAllocate(SessionID, "SecurityViewListGet", iSessionToken)

        Try

            pSecurityViewsList = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.SecurityView.ListGet()
            If pSecurityViewsList IsNot Nothing AndAlso pSecurityViewsList.Item IsNot Nothing Then
                ' The count is the Item array length with the fixed value 30; 16 views are
                ' recorded as 16.
                SharedState.Manager.SessionStatsUpdate(iSessionToken, pSecurityViewsList.Item.Length, 30, csDtoQuery.LS_QUERY_MODE.IS_NONE)
            End If

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return pSecurityViewsList

    End Function

    ''' <summary>
    ''' Deletes by String code. The bit-position variant passes a Short to the same Delete name.
    ''' </summary>
    <WebMethod(Description:="Delete a Security View", EnableSession:=True)> _
     Public Function SecurityViewDeleteByCode(ByVal SessionID As String, ByVal Code As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "SecurityViewDeleteByCode", iSessionToken)

        Try


            ' No stats are recorded for security view deletes, and a thrown exception leaves bOK
            ' False.
            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.SecurityView.Delete(Code)


        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Deletes by Short bit position through the same Delete name as the code-based variant.
    ''' </summary>
    <WebMethod(Description:="Delete a Security View", EnableSession:=True)> _
    Public Function SecurityViewDeleteByBitPosition(ByVal SessionID As String, ByVal BitPosition As Short) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "SecurityViewDeleteByBitPosition", iSessionToken)

        Try


            ' The Short argument determines which Delete overload runs.
            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.SecurityView.Delete(BitPosition)


        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' pSecViewItem and ErrorMessage are ByRef, so Create's changes and messages return to the
    ''' caller.
    ''' </summary>
    <WebMethod(Description:="Create a Security View", EnableSession:=True)> _
    Public Function SecurityViewCreate(ByVal SessionID As String _
                           , ByRef pSecViewItem As csDtoSecurityViewItem _
                         , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "SecurityViewCreate", iSessionToken)

        Try

            ' Security view creation records no stats; bOK stays False if Create throws.
            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.SecurityView.Create(pSecViewItem, ErrorMessage)

        Catch

        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Calls SecurityView.Update, with pSecViewItem and ErrorMessage passed back to the caller by
    ''' reference.
    ''' </summary>
    <WebMethod(Description:="Create a Security View", EnableSession:=True)> _
     Public Function SecurityViewUpdate(ByVal SessionID As String _
                                       , ByRef pSecViewItem As csDtoSecurityViewItem _
                                       , ByRef ErrorMessage As String) As Boolean

        Dim bOK As Boolean
        Dim iWorkerIndex As Integer
        Dim iSessionToken As Integer

        iWorkerIndex = _SessionAllocate(SessionID, "SecurityViewUpdate", iSessionToken)

        Try

            ' Like Create, this records no stats; a failure shows up as False plus any
            ' ErrorMessage text.
            bOK = SharedState.Manager.Worker.Item(iWorkerIndex).oAgora.DTO.SecurityView.Update(pSecViewItem, ErrorMessage)

        Catch


        Finally
            _SessionRelease(iSessionToken)
        End Try

        Return bOK

    End Function

#End Region

End Class

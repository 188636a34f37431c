' Logs users on through the gateway and answers which users hold given profile rights. It caches
' each answer per user name and right, so the engine is asked once per pair. The cache is a list
' of per-user items, and each item holds a list of right/granted pairs. ProfileGrantsAccessTo
' fills the cache lazily, and ListGet clears it before walking the full user list, so each listing
' reads rights afresh. A user the engine cannot find is answered False and nothing is cached for
' that user. The two FindUserByName overloads ignore case, while the cache compares names exactly.
Imports Agora.Engine
Imports Agora.Gateway

Public Class AgoraUserFacade

    ''' <summary>
    ''' Invalid here means the right has no cached entry yet for that user, not that it is refused.
    ''' </summary>
    Private Enum UserProfileCacheItemProfileFindResult
        Invalid
        GrantsAccess
        NoAccess
    End Enum

    ''' <summary>
    ''' One cached answer: a profile right and whether the engine granted it.
    ''' </summary>
    Private Class UserProfileCacheProfileItem
        Public ProfileRight As csEngineConstants.LS_USER_PROFILE
        Public IsGranted As Boolean

        Public Sub New(ByVal Right As csEngineConstants.LS_USER_PROFILE, ByVal IsGranted As Boolean)
            ProfileRight = Right
            Me.IsGranted = IsGranted
        End Sub
    End Class

    ''' <summary>
    ''' Cached rights for one user name; Rights holds UserProfileCacheProfileItem entries only.
    ''' </summary>
    Private Class UserProfileCacheItem
        Public UserName As String
        Public Rights As ArrayList


        Public Sub New(ByVal UserName As String)
            Me.UserName = UserName
            Rights = New ArrayList
        End Sub
    End Class

    Private _Agora As Gateway.csAgora
    Private _UserProfileCache As New ArrayList

    Public Sub New(ByVal Agora As Gateway.csAgora)
        _Agora = Agora
    End Sub

    Public Function LogOn(ByVal UserName As String, ByVal Password As String) As Boolean

        Dim Result As csDtoUser.LS_USER_VALIDATE
        Dim ResultText As String = ""
        Dim UserValidationCode As String = ""

        Result = _Agora.Users.Logon(UserName, Password, csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, _
                                   ResultText, UserValidationCode)

        ' Only OK counts as success; any other code is a failure.
        LogOn = (Result = csDtoUser.LS_USER_VALIDATE.OK)

        ' The gateway's text is shown only when it is not empty, as information on success and as
        ' a warning on failure.
        If ResultText <> "" Then
            NeedleMain.SafeMessage(ResultText, , , If(LogOn, MessageBoxIcon.Information, MessageBoxIcon.Exclamation))
        End If

    End Function
    Public Function FindUserByName(ByVal VisionUsers As List(Of csDtoUserItem), ByVal UserName As String) As csDtoUserItem
        ' Both sides are upper-cased, so "jsmith" matches a user whose Code is "JSMITH"; the first
        ' match wins and Nothing means no match.
        UserName = UserName.ToUpper

        For I As Integer = 0 To VisionUsers.Count - 1
            If VisionUsers(I).Code.ToUpper = UserName Then
                Return VisionUsers(I)
            End If

        Next

        Return Nothing

    End Function
    ''' <summary>
    ''' Same search over an ArrayList, where each element is converted to csDtoUserItem as it is
    ''' read.
    ''' </summary>
    Public Function FindUserByName(ByVal VisionUsers As ArrayList, ByVal UserName As String) As csDtoUserItem
        UserName = UserName.ToUpper

        Dim VisionUser As csDtoUserItem

        For I As Integer = 0 To VisionUsers.Count - 1
            VisionUser = VisionUsers(I)
            If VisionUser.Code.ToUpper = UserName Then
                Return VisionUser
            End If
        Next

        Return Nothing

    End Function

    Private Function UserProfileCacheFindUserName(ByVal UserName As String) As UserProfileCacheItem

        Dim UserProfile As UserProfileCacheItem

        For I As Integer = 0 To _UserProfileCache.Count - 1
            UserProfile = _UserProfileCache(I)
            ' Exact, case-sensitive comparison, unlike FindUserByName, so "jsmith" and "JSMITH"
            ' get separate cache items.
            If UserProfile.UserName = UserName Then Return UserProfile
        Next

        Return Nothing
    End Function

    Private Function UserProfileCacheItemFindProfileRight(ByVal Item As UserProfileCacheItem, ByVal ProfileRight As _
                                                          Agora.Engine.csEngineConstants.LS_USER_PROFILE) As UserProfileCacheItemProfileFindResult
        Dim Right As UserProfileCacheProfileItem

        ' The first entry for the right decides; entries are added only when none exists, so there
        ' is one per right.
        For I As Integer = 0 To Item.Rights.Count - 1
            Right = Item.Rights(I)
            If Right.ProfileRight = ProfileRight Then
                If Right.IsGranted Then
                    Return UserProfileCacheItemProfileFindResult.GrantsAccess
                Else
                    Return UserProfileCacheItemProfileFindResult.NoAccess
                End If
            End If
        Next

        Return UserProfileCacheItemProfileFindResult.Invalid

    End Function
    ''' <summary>
    ''' Checks the cache first and asks the engine only for a missing user or right. The engine's
    ''' ProfileGrantsAccessTo takes no user name, so each call to it directly follows the Find for
    ''' that user.
    ''' </summary>
    Public Function ProfileGrantsAccessTo(ByVal UserName As String, ByVal ProfileRight As Agora.Engine.csEngineConstants.LS_USER_PROFILE) As Boolean

        Dim ProfileAccess As UserProfileCacheItem

        ProfileAccess = UserProfileCacheFindUserName(UserName)

        If ProfileAccess Is Nothing Then
            ' An unknown user returns False and is not cached, so a later call asks the engine
            ' again.
            If NeedleMain.oAgora.Direct.LocalClient.Engine.User.Find(UserName, False) = False Then Return False

            ProfileAccess = New UserProfileCacheItem(UserName)
            Dim ProfileRightItem As New UserProfileCacheProfileItem(ProfileRight, NeedleMain.oAgora.Direct.LocalClient.Engine.User.ProfileGrantsAccessTo(ProfileRight))
            ProfileAccess.Rights.Add(ProfileRightItem)
            _UserProfileCache.Add(ProfileAccess)
            Return ProfileRightItem.IsGranted
        Else

            Select Case UserProfileCacheItemFindProfileRight(ProfileAccess, ProfileRight)
                Case UserProfileCacheItemProfileFindResult.Invalid
                    ' The user is cached but this right is not, so the engine is asked and the
                    ' answer is appended to that user's list.
                    If NeedleMain.oAgora.Direct.LocalClient.Engine.User.Find(UserName, False) = False Then Return False

                    Dim ProfileRightItem As New UserProfileCacheProfileItem(ProfileRight, NeedleMain.oAgora.Direct.LocalClient.Engine.User.ProfileGrantsAccessTo(ProfileRight))
                    ProfileAccess.Rights.Add(ProfileRightItem)
                    Return ProfileRightItem.IsGranted

                Case UserProfileCacheItemProfileFindResult.GrantsAccess
                    Return True

                Case UserProfileCacheItemProfileFindResult.NoAccess
                    Return False

            End Select
        End If

    End Function

    ''' <summary>
    ''' Returns the users granted at least one of the given rights. With no rights passed,
    ''' GrantsAccess stays False and the list is empty. For example, with rights A and B, a user
    ''' denied A but granted B is included after two lookups.
    ''' </summary>
    Public Function ListGet(ByVal ParamArray ProfileAccessPrivileges As csEngineConstants.LS_USER_PROFILE()) As List(Of csDtoUserItem)

        Dim Result As New List(Of csDtoUserItem)
        Dim GrantsAccess As Boolean
        Dim VisionUserList As csDtoUserList

        VisionUserList = NeedleMain.oAgora.Direct.Users.ListGet()
        ' Emptying the cache makes this listing re-read every right from the engine.
        _UserProfileCache.Clear()

        For I As Integer = 0 To VisionUserList.Item.Length - 1
            GrantsAccess = False

            For A As Integer = 0 To ProfileAccessPrivileges.Length - 1
                GrantsAccess = ProfileGrantsAccessTo(VisionUserList.Item(I).Code, ProfileAccessPrivileges(A))
                ' Stops at the first granted right, so later rights for this user are neither
                ' asked nor cached.
                If GrantsAccess Then Exit For
            Next

            If GrantsAccess Then
                Result.Add(VisionUserList.Item(I))
            End If
        Next

        Return Result

    End Function
End Class

' Members of the DTO sections (csDtoSections.vb) that the gateway (018) and the web service (036)
' call. Each wraps the engine's own public class (csServer, csConfig, csSystem, csSercurityView,
' csUser, csTreeHierarchy, csEMailPopulator) and maps its records to the DTOs. The members that
' need the query engine core (csAlchemyBase, issue 4) are declared with the body the core is to
' fill.

Partial Public Class csDtoSystem

    ''' <summary>
    ''' The engine's version and build as csSystem reports them.
    ''' </summary>
    Public Function AssemblyDetailsGet() As csDtoSystemAssembly
        Dim Item As New csDtoSystemAssembly
        Item.Version = Engine.System.Version & ""
        Item.VersionBuild = Engine.System.EngineVersion & ""
        Return Item
    End Function

    ''' <summary>
    ''' The licence details as the engine holds them after its own serial checks; nothing here
    ''' checks or changes them.
    ''' </summary>
    Public Function SerialisationDetailsGet() As csDtoSystemSerialisation
        Dim Item As New csDtoSystemSerialisation
        Item.Licensee = Engine.System.SerialLicensee & ""
        Item.LicenseeNo = Engine.System.SerialLicenseeNo & ""
        Item.ExpiryDate = Engine.System.SerialExpiryDate
        Item.SoftwareSupplier = Engine.System.SerialSoftwareSupplier & ""
        Item.ModeDemo = Engine.System.ModeDemo
        Item.ModeDeveloper = Engine.System.ModeDeveloper
        Item.IsInvalid = Engine.EngineBase.curSerialisation.SerialKeyInvalid
        Return Item
    End Function

    ''' <summary>
    ''' The client's e-mail settings (client store group LS_MAL) as the engine's e-mail
    ''' populator reads them.
    ''' </summary>
    Public Function EmailSettingsGet() As csDtoSystemEmail
        Dim Mail As New csEmailSettingsCarrier
        Dim Item As New csDtoSystemEmail
        Engine.EMailPopulator.Populate(Mail)
        Item.MailSystem = CType(Mail.MailSystem, csDtoSystemEmail.LS_EMAIL_SYSTEM)
        Item.PassedTest = Mail.TestPassed
        Item.UserName = Mail.UserName & ""
        Item.Password = Mail.Password & ""
        Item.ReplyAddress = Mail.ReplyAddress & ""
        Item.TimeOut = Mail.TimeOut
        Item.MAPI.ProfileName = Mail.ProfileName & ""
        Item.POP.PortNumber = Mail.POPPortNumber & ""
        Select Case Item.MailSystem
            Case csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_LOTUS
                Item.LOTUS.ServerName = Mail.ServerName & ""
                Item.LOTUS.File = Mail.UserName & ""
                Item.LOTUS.Password = Mail.Password & ""
                Item.LOTUS.ReplyAddress = Mail.ReplyAddress & ""
            Case Else
                Item.SMTP.ServerName = Mail.ServerName & ""
                Item.SMTP.PortNumber = Mail.SMTPPortNumber & ""
        End Select
        Return Item
    End Function

    ''' <summary>
    ''' The data link auto-update folder of the server register (AGAUTOUPDATEDIR).
    ''' </summary>
    Public Function DataLinkUpdateSettingsGet() As csDtoSystemDataLinkSettings
        Dim Item As New csDtoSystemDataLinkSettings
        Item.Directory = Engine.System.AutoUpdateDirectory & ""
        Item.ForceUpdate = Engine.System.AutoUpdateDirectoryIsForced
        Item.IsValidDirectory = Engine.System.AutoUpdateDirectoryIsValid
        Return Item
    End Function

    Public Sub DataLinkUpdateSettingsSet(ByRef Settings As csDtoSystemDataLinkSettings)
        Engine.System.AutoUpdateDirectorySet(Settings.Directory, Settings.ForceUpdate)
    End Sub

    ''' <summary>
    ''' The object the e-mail populator fills (it stands where the mail control was handed in).
    ''' </summary>
    Private Class csEmailSettingsCarrier
        Public MailSystem As Integer
        Public MailLanguage As Object
        Public TestPassed As Boolean
        Public ProfileName As String
        Public TimeOut As Integer
        Public ServerName As String
        Public SMTPPortNumber As String
        Public POPPortNumber As String
        Public UserName As String
        Public Password As String
        Public ReplyAddress As String
    End Class
End Class

Partial Public Class csDtoStore

    Private _Server As csDtoStoreServer
    Private _Config As csDtoStoreConfig

    ''' <summary>
    ''' The server register (lasAG_SYSTEM) and its blob store (lasAG_BLOB).
    ''' </summary>
    Public ReadOnly Property Server() As csDtoStoreServer
        Get
            If _Server Is Nothing Then _Server = New csDtoStoreServer(Engine)
            Return _Server
        End Get
    End Property

    ''' <summary>
    ''' The client configuration store (Config table of the client settings).
    ''' </summary>
    Public ReadOnly Property Config() As csDtoStoreConfig
        Get
            If _Config Is Nothing Then _Config = New csDtoStoreConfig(Engine)
            Return _Config
        End Get
    End Property
End Class

''' <summary>
''' Server register values by Group and Code: the register key is Group & ":" & Code (a Code
''' ending in "*" finds every code of the group that starts so). DataText1 is the value.
''' </summary>
Public Class csDtoStoreServer
    Private Engine As csEnginePublic
    Public ReadOnly Blob As csDtoStoreServerBlob

    Friend Sub New(ByVal pEngine As csEnginePublic)
        Engine = pEngine
        Blob = New csDtoStoreServerBlob(pEngine)
    End Sub

    Private Shared Function KeyGet(ByVal Group As String, ByVal Code As String) As String
        Return Trim(Group) & ":" & Trim(Code)
    End Function

    ''' <summary>
    ''' The record the register read last, as an item of the group.
    ''' </summary>
    Private Function ItemGet(ByVal Group As String) As csDtoStoreServerItem
        Dim Item As New csDtoStoreServerItem
        Item.Group = Trim(Group)
        Item.Code = Mid(Engine.Server.KeyID, Len(Trim(Group)) + 2)
        Item.DataInteger = Engine.Server.Number
        Item.DataText1 = Engine.Server.Data1
        Item.DataText2 = Engine.Server.Data2
        Item.DataText3 = Engine.Server.Data3
        Item.DataText4 = Engine.Server.Data4
        Return Item
    End Function

    Public Function ValueGet(ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String) As String
        If Engine.Server.Find(KeyGet(Group, Code)) Then Return DefaultValue
        Return Engine.Server.Data1
    End Function

    ''' <summary>
    ''' Writes the value; True when the register took it.
    ''' </summary>
    Public Function ValueSet(ByVal Group As String, ByVal Code As String, ByVal DataText As String) As Boolean
        Return Not Engine.EngineBase.ServerRegisterCommit(KeyGet(Group, Code), 0, DataText, "", "", "", False, csEngineBase.LS_SERVER_REG_COMMIT.IS_AUTO, False)
    End Function

    Public Function RecordSet(ByRef ServerItem As csDtoStoreServerItem) As Boolean
        With ServerItem
            Return Not Engine.EngineBase.ServerRegisterCommit(KeyGet(.Group, .Code), .DataInteger, .DataText1, .DataText2, .DataText3, .DataText4, False, csEngineBase.LS_SERVER_REG_COMMIT.IS_AUTO, False)
        End With
    End Function

    ''' <summary>
    ''' The record, or Nothing when the register holds none under Group and Code.
    ''' </summary>
    Public Function RecordGet(ByVal Group As String, ByVal Code As String) As csDtoStoreServerItem
        If Engine.Server.Find(KeyGet(Group, Code)) Then Return Nothing
        Return ItemGet(Group)
    End Function

    ''' <summary>
    ''' Every record of the group whose code fits Code (see the class); Item is Nothing when none.
    ''' </summary>
    Public Function Find(ByVal Group As String, ByVal Code As String) As csDtoStoreServerList
        Dim List As New csDtoStoreServerList
        Dim Items As New List(Of csDtoStoreServerItem)
        If Not Engine.Server.Find(KeyGet(Group, Code)) Then
            Do
                Items.Add(ItemGet(Group))
                If Engine.Server.EOF Then Exit Do
                Engine.Server.MoveNext()
            Loop Until Engine.Server.EOF
        End If
        If Items.Count > 0 Then List.Item = Items.ToArray()
        Return List
    End Function

    ''' <summary>
    ''' Deletes the record (every fitting record for a Code ending in "*"); True when done.
    ''' </summary>
    Public Function Delete(ByVal Group As String, ByVal Code As String) As Boolean
        Return Not Engine.Server.Delete(KeyGet(Group, Code))
    End Function
End Class

''' <summary>
''' The server blob store through the engine's csServer.BlobData* calls (which return True on
''' failure).
''' </summary>
Public Class csDtoStoreServerBlob
    Private Engine As csEnginePublic

    Friend Sub New(ByVal pEngine As csEnginePublic)
        Engine = pEngine
    End Sub

    ''' <summary>
    ''' The blob, read by the engine into its blob folder (or as a string buffer); Nothing when
    ''' it can't be read.
    ''' </summary>
    Public Function ObjectGet(ByVal Category As Integer, ByVal BlobID As Integer) As csDtoStoreServerBlobItem
        Dim Item As New csDtoStoreServerBlobItem
        Item.Category = Category
        Item.BlobID = BlobID
        If Engine.Server.BlobDataRead(Category, BlobID, Item.Other, Item.FileSize, Item.FileName, Item.FileNameIsStringBuffer) Then Return Nothing
        Return Item
    End Function

    ''' <summary>
    ''' Saves a new blob and returns its BlobID (also set in the item), or -1 on failure.
    ''' </summary>
    Public Function ObjectSet(ByRef BlobItem As csDtoStoreServerBlobItem) As Integer
        With BlobItem
            If Engine.Server.BlobDataSave(.Category, .Other, .FileName, .BlobID, .FileNameIsStringBuffer) Then Return -1
            Return .BlobID
        End With
    End Function

    Public Function ObjectUpdate(ByRef BlobItem As csDtoStoreServerBlobItem) As Boolean
        With BlobItem
            Return Not Engine.Server.BlobDataUpdate(.Category, .BlobID, .Other, .FileName, .FileNameIsStringBuffer)
        End With
    End Function

    Public Function ObjectDelete(ByVal Category As Integer, ByVal BlobID As Integer) As Boolean
        Return Not Engine.Server.BlobDataDelete(Category, BlobID)
    End Function

    ''' <summary>
    ''' Deletes every blob of the list; True when all were deleted.
    ''' </summary>
    Public Function ObjectDeleteList(ByVal BlobList As csDtoStoreServerBlobList) As Boolean
        Dim Done As Boolean = True
        If BlobList Is Nothing OrElse BlobList.Item Is Nothing Then Return True
        For Each Item As csDtoStoreServerBlobItem In BlobList.Item
            If Item Is Nothing Then Continue For
            If Not ObjectDelete(Item.Category, Item.BlobID) Then Done = False
        Next
        Return Done
    End Function
End Class

''' <summary>
''' The client configuration store through the engine's csConfig.
''' </summary>
Public Class csDtoStoreConfig
    Private Engine As csEnginePublic

    Friend Sub New(ByVal pEngine As csEnginePublic)
        Engine = pEngine
    End Sub

    ''' <summary>
    ''' The value under Group, Category (the config type) and Code, or DefaultValue when there is
    ''' none.
    ''' </summary>
    Public Function ValueGet(ByVal Group As String, ByVal Category As String, ByVal Code As String, ByVal DefaultValue As String, Optional ByVal RemoveComments As Boolean = True) As String
        If Engine.Config.Find(Group, Category, Code, RemoveComments) Then Return DefaultValue
        Return Engine.Config.Value
    End Function
End Class

Partial Public Class csDtoSecurityView

    ''' <summary>
    ''' The view the engine's security view list stands on, as an item.
    ''' </summary>
    Private Function ItemGet() As csDtoSecurityViewItem
        Dim Item As New csDtoSecurityViewItem
        Dim i As Short
        With Engine.SercurityView
            Item.Code = Trim(.Description)
            Item.BitPosition = .BitPosition
            Item.IsAdmin = .IsAdmin
            For i = 1 To .UserNameCount
                With Item.Details.Add()
                    .Code = Engine.SercurityView.UserName(i)
                    .Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_USER
                End With
            Next
            For i = 1 To .UserProfileCount
                With Item.Details.Add()
                    .Code = Engine.SercurityView.UserProfile(i)
                    .Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_GROUP
                End With
            Next
        End With
        Return Item
    End Function

    Public Function ListGet() As csDtoSecurityViewList
        Dim List As New csDtoSecurityViewList
        Dim Items As New List(Of csDtoSecurityViewItem)
        If Not Engine.SercurityView.Find(0) Then
            Do While Not Engine.SercurityView.Eof
                Items.Add(ItemGet())
                Engine.SercurityView.MoveNext()
            Loop
        End If
        If Items.Count > 0 Then List.Item = Items.ToArray()
        Return List
    End Function

    ''' <summary>
    ''' The view of that name (case and outer spaces aside), or Nothing.
    ''' </summary>
    Public Function Find(ByVal Code As String) As csDtoSecurityViewItem
        Dim List As csDtoSecurityViewList = ListGet()
        If List.Item Is Nothing Then Return Nothing
        For Each Item As csDtoSecurityViewItem In List.Item
            If UCase(Trim(Item.Code)) = UCase(Trim(Code)) Then Return Item
        Next
        Return Nothing
    End Function

    Public Function Find(ByVal BitPosition As Short) As csDtoSecurityViewItem
        If BitPosition <= 0 Then Return Nothing
        If Engine.SercurityView.Find(BitPosition) Then Return Nothing
        Return ItemGet()
    End Function

    ''' <summary>
    ''' Writes the view under the bit position with its users and profiles.
    ''' </summary>
    Private Sub Commit(ByVal BitPosition As Short, ByRef pSecViewItem As csDtoSecurityViewItem)
        Dim Profiles(0) As String
        Dim Users(0) As String
        Dim ProfileCount As Short
        Dim UserCount As Short
        If pSecViewItem.Details IsNot Nothing AndAlso pSecViewItem.Details.Item IsNot Nothing Then
            For Each Detail As csDtoSecurityViewDetailsItem In pSecViewItem.Details.Item
                If Detail Is Nothing OrElse Trim(Detail.Code) = "" Then Continue For
                If Detail.Category = LS_SECURITY_VIEW_CATEGORY.LS_SEC_VIEW_GROUP Then
                    ProfileCount += 1S
                    ReDim Preserve Profiles(ProfileCount)
                    Profiles(ProfileCount) = Trim(Detail.Code)
                Else
                    UserCount += 1S
                    ReDim Preserve Users(UserCount)
                    Users(UserCount) = Trim(Detail.Code)
                End If
            Next
        End If
        Engine.SercurityView.Commit(BitPosition, Trim(pSecViewItem.Code), Profiles, ProfileCount, Users, UserCount)
        pSecViewItem.BitPosition = BitPosition
    End Sub

    ''' <summary>
    ''' Adds a new view on a free bit position. False, with ErrorMessage, when the name is blank or
    ''' taken or no bit position is free.
    ''' </summary>
    Public Function Create(ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        Dim BitPosition As Short
        ErrorMessage = ""
        If pSecViewItem Is Nothing OrElse Trim(pSecViewItem.Code) = "" Then
            ErrorMessage = "Security view code is blank"
            Return False
        End If
        If Find(pSecViewItem.Code) IsNot Nothing Then
            ErrorMessage = "Security view " & Trim(pSecViewItem.Code) & " already exists"
            Return False
        End If
        BitPosition = Engine.SercurityView.FreeBitPosition()
        If BitPosition <= 0 Then
            ErrorMessage = "No free security view position"
            Return False
        End If
        Commit(BitPosition, pSecViewItem)
        Return True
    End Function

    ''' <summary>
    ''' Rewrites an existing view, found by its bit position (or its name when that is 0).
    ''' </summary>
    Public Function Update(ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        Dim Existing As csDtoSecurityViewItem
        ErrorMessage = ""
        If pSecViewItem Is Nothing OrElse Trim(pSecViewItem.Code) = "" Then
            ErrorMessage = "Security view code is blank"
            Return False
        End If
        If pSecViewItem.BitPosition > 0 Then
            Existing = Find(pSecViewItem.BitPosition)
        Else
            Existing = Find(pSecViewItem.Code)
        End If
        If Existing Is Nothing Then
            ErrorMessage = "Security view " & Trim(pSecViewItem.Code) & " not found"
            Return False
        End If
        Commit(Existing.BitPosition, pSecViewItem)
        Return True
    End Function

    Public Function Delete(ByVal Code As String) As Boolean
        Dim Existing As csDtoSecurityViewItem = Find(Code)
        If Existing Is Nothing Then Return False
        Engine.SercurityView.Delete(Existing.BitPosition)
        Return True
    End Function

    Public Function Delete(ByVal BitPosition As Short) As Boolean
        If Find(BitPosition) Is Nothing Then Return False
        Engine.SercurityView.Delete(BitPosition)
        Return True
    End Function
End Class

Partial Public Class csDtoUserRemoteSecurity

    Private Function ItemGet() As csDtoUserRemoteSecItem
        Dim Item As New csDtoUserRemoteSecItem
        Item.Code = Engine.User.RemoteSecurityUserName & ""
        Item.Password = Engine.User.RemoteSecurityPassword & ""
        Item.GroupCode = Engine.User.RemoteSecurityUserGroup & ""
        Return Item
    End Function

    Private Function GroupItemGet() As csDtoUserRemoteSecGroupItem
        Dim Item As New csDtoUserRemoteSecGroupItem
        Item.Code = Engine.User.RemoteSecurityGroupCode & ""
        Item.Description = Engine.User.RemoteSecurityGroupDescription & ""
        If Engine.User.RemoteSecurityGroupAdministrator Then
            Item.Category = LS_USER_REMOTE_SEC_CATEGORY.ADMIN
        Else
            Item.Category = LS_USER_REMOTE_SEC_CATEGORY.NORMAL
        End If
        Return Item
    End Function

    Public Function Find(ByVal Code As String) As csDtoUserRemoteSecItem
        If Engine.User.RemoteSecurityFind(Code) Then Return Nothing
        Return ItemGet()
    End Function

    ''' <summary>
    ''' Every remote-security user, and whether remote security is on.
    ''' </summary>
    Public Function ListGet() As csDtoUserRemoteSecList
        Dim List As New csDtoUserRemoteSecList
        Dim Items As New List(Of csDtoUserRemoteSecItem)
        List.Enabled = Engine.User.RemoteSecurityEnabled
        If Not Engine.User.RemoteSecurityFind("*") Then
            Do
                Items.Add(ItemGet())
                If Engine.User.RemoteSecurityEof Then Exit Do
                Engine.User.RemoteSecurityMoveNext()
            Loop Until Engine.User.RemoteSecurityEof
        End If
        If Items.Count > 0 Then List.Item = Items.ToArray()
        Return List
    End Function

    Private Sub Commit(ByRef UserRemoteSecItem As csDtoUserRemoteSecItem)
        Engine.User.RemoteSecurityUserName = Trim(UserRemoteSecItem.Code)
        Engine.User.RemoteSecurityPassword = UserRemoteSecItem.Password
        Engine.User.RemoteSecurityUserGroup = Trim(UserRemoteSecItem.GroupCode)
        Engine.User.RemoteSecurityCommit()
    End Sub

    Public Function Create(ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
        ErrorMessage = ""
        If UserRemoteSecItem Is Nothing OrElse Trim(UserRemoteSecItem.Code) = "" Then
            ErrorMessage = "Remote security user code is blank"
            Return False
        End If
        If Find(UserRemoteSecItem.Code) IsNot Nothing Then
            ErrorMessage = "Remote security user " & Trim(UserRemoteSecItem.Code) & " already exists"
            Return False
        End If
        Commit(UserRemoteSecItem)
        Return True
    End Function

    Public Function Update(ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
        ErrorMessage = ""
        If UserRemoteSecItem Is Nothing OrElse Trim(UserRemoteSecItem.Code) = "" Then
            ErrorMessage = "Remote security user code is blank"
            Return False
        End If
        If Find(UserRemoteSecItem.Code) Is Nothing Then
            ErrorMessage = "Remote security user " & Trim(UserRemoteSecItem.Code) & " not found"
            Return False
        End If
        Commit(UserRemoteSecItem)
        Return True
    End Function

    Public Function Delete(ByVal Code As String) As Boolean
        Return Not Engine.User.RemoteSecurityDelete(Code)
    End Function

    Public Function GroupFind(ByVal Code As String) As csDtoUserRemoteSecGroupItem
        If Trim(Code) = "" Then Return Nothing
        If Engine.User.RemoteSecurityGroupFind(Code) Then Return Nothing
        Return GroupItemGet()
    End Function

    ''' <summary>
    ''' Every remote-security group (the engine lists them all for a blank group).
    ''' </summary>
    Public Function GroupListGet() As csDtoUserRemoteSecGroupList
        Dim List As New csDtoUserRemoteSecGroupList
        Dim Items As New List(Of csDtoUserRemoteSecGroupItem)
        If Not Engine.User.RemoteSecurityGroupFind("") Then
            Do
                Items.Add(GroupItemGet())
                If Engine.User.RemoteSecurityGroupEof Then Exit Do
                Engine.User.RemoteSecurityGroupMoveNext()
            Loop Until Engine.User.RemoteSecurityGroupEof
        End If
        If Items.Count > 0 Then List.Item = Items.ToArray()
        Return List
    End Function

    Private Function GroupCheck(ByRef Item As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String, ByVal MustExist As Boolean) As Boolean
        ErrorMessage = ""
        If Item Is Nothing OrElse Trim(Item.Code) = "" Then
            ErrorMessage = "Remote security group code is blank"
            Return False
        End If
        If (GroupFind(Item.Code) IsNot Nothing) <> MustExist Then
            ErrorMessage = "Remote security group " & Trim(Item.Code) & IIf(MustExist, " not found", " already exists").ToString
            Return False
        End If
        Return True
    End Function

    Public Function GroupCreate(ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
        If Not GroupCheck(UserRemoteSecGroupItem, ErrorMessage, False) Then Return False
        With UserRemoteSecGroupItem
            Engine.User.RemoteSecurityGroupCommit(Trim(.Code), .Description, .Category = LS_USER_REMOTE_SEC_CATEGORY.ADMIN)
        End With
        Return True
    End Function

    Public Function GroupUpdate(ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
        If Not GroupCheck(UserRemoteSecGroupItem, ErrorMessage, True) Then Return False
        With UserRemoteSecGroupItem
            Engine.User.RemoteSecurityGroupCommit(Trim(.Code), .Description, .Category = LS_USER_REMOTE_SEC_CATEGORY.ADMIN)
        End With
        Return True
    End Function

    Public Function GroupDelete(ByVal Code As String) As Boolean
        Return Not Engine.User.RemoteSecurityGroupDelete(Code)
    End Function
End Class

Partial Public Class csDtoTreeHierarchy

    ''' <summary>
    ''' The engine's current tree node as an item.
    ''' </summary>
    Private Function ItemGet() As csDtoTreeHierarchyItem
        Dim Item As New csDtoTreeHierarchyItem
        With Engine.TreeHierarchy
            Item.Category = .ItemCategory
            Item.NodeID = .ItemNodeID
            Item.ParentID = .ItemParentID
            Item.NodeType = .ItemNodeType
            Item.NodeSubType = .ItemNodeSubType
            Item.Code = .ItemCode & ""
            Item.Title = .ItemTitle & ""
            Item.Comments = .ItemComments & ""
            Item.Link1ID = .ItemLinkID(1)
            Item.Link2ID = .ItemLinkID(2)
            Item.Other = .ItemOther
            Item.ModifiedBy = .ItemModifiedBy & ""
            Item.Modified = .ItemModified
            Item.Locked = CShort(IIf(.ItemLocked, 1, 0))
            Item.InvalidCRC = Not .IsCRCValid()
        End With
        Item.Password = Engine.EngineBase.curHTree.Password & ""
        Item.Other2 = Engine.EngineBase.curHTree.Other2
        Return Item
    End Function

    ''' <summary>
    ''' Puts the item into the engine's current tree node.
    ''' </summary>
    Private Sub ItemSet(ByVal Item As csDtoTreeHierarchyItem)
        Engine.TreeHierarchy.Clear()
        With Engine.TreeHierarchy
            .ItemCategory = Item.Category
            .ItemNodeID = Item.NodeID
            .ItemParentID = Item.ParentID
            .ItemNodeType = Item.NodeType
            .ItemNodeSubType = Item.NodeSubType
            .ItemCode = Item.Code
            .ItemTitle = Item.Title
            .ItemComments = Item.Comments
            .ItemLinkID(1) = Item.Link1ID
            .ItemLinkID(2) = Item.Link2ID
            .ItemOther = Item.Other
            .ItemModifiedBy = Item.ModifiedBy
            .ItemModified = Item.Modified
            .ItemLocked = (Item.Locked <> 0)
        End With
        Engine.EngineBase.curHTree.Password = Item.Password
        Engine.EngineBase.curHTree.Other2 = Item.Other2
    End Sub

    ''' <summary>
    ''' The node, or Nothing when the category holds no such node.
    ''' </summary>
    Public Function Find(ByVal Category As Integer, ByVal NodeID As Integer) As csDtoTreeHierarchyItem
        If Engine.TreeHierarchy.Find(Category, NodeID) Then Return Nothing
        Return ItemGet()
    End Function

    ''' <summary>
    ''' The direct children of ParentID, through the engine's child list.
    ''' </summary>
    Public Function FindChildren(ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
        Dim List As New csDtoTreeHierarchyList
        Dim Items As New List(Of csDtoTreeHierarchyItem)
        Dim NodeIdList() As Integer = Nothing
        Dim Count As Integer
        Dim Item As csDtoTreeHierarchyItem
        Dim i As Integer
        If Not Engine.TreeHierarchy.FindChildren(Category, ParentID, NodeIdList, Count) AndAlso NodeIdList IsNot Nothing Then
            For i = 0 To UBound(NodeIdList)
                If Items.Count >= Count Then Exit For
                If NodeIdList(i) = 0 Then Continue For
                Item = Find(Category, NodeIdList(i))
                If Item IsNot Nothing Then Items.Add(Item)
            Next
        End If
        If Items.Count > 0 Then List.Item = Items.ToArray()
        Return List
    End Function

    ''' <summary>
    ''' The nodes that share ParentID in the category, in the engine's hierarchy order.
    ''' </summary>
    Public Function FindSiblings(ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
        Dim List As New csDtoTreeHierarchyList
        Dim Items As New List(Of csDtoTreeHierarchyItem)
        If Not Engine.TreeHierarchy.CustomFind("SELECT * FROM lasAG_HTREE WHERE Category=" & CInt(Category) & " AND ParentID=" & CInt(ParentID) & " ORDER BY NodeID") Then
            Do While Not Engine.TreeHierarchy.CustomEof
                Items.Add(ItemGet())
                Engine.TreeHierarchy.CustomMoveNext()
            Loop
        End If
        If Items.Count > 0 Then List.Item = Items.ToArray()
        Return List
    End Function

    ''' <summary>
    ''' Deletes the listed nodes; True when all were deleted.
    ''' </summary>
    Public Function Delete(ByRef List As csDtoTreeHierarchyList) As Boolean
        Dim Done As Boolean = True
        If List Is Nothing OrElse List.Item Is Nothing Then Return True
        For Each Item As csDtoTreeHierarchyItem In List.Item
            If Item Is Nothing Then Continue For
            If Engine.TreeHierarchy.Delete(Item.Category, Item.NodeID) Then Done = False
        Next
        Return Done
    End Function

    Public Function DeleteAll(ByVal Category As Integer) As Boolean
        Return Not Engine.TreeHierarchy.Delete(Category, -1)
    End Function

    ''' <summary>
    ''' Inserts the listed nodes; each item gets the NodeID the engine gave it.
    ''' </summary>
    Public Function Add(ByRef List As csDtoTreeHierarchyList) As Boolean
        Dim NodeID As Integer
        Dim Done As Boolean = True
        If List Is Nothing OrElse List.Item Is Nothing Then Return True
        For Each Item As csDtoTreeHierarchyItem In List.Item
            If Item Is Nothing Then Continue For
            ItemSet(Item)
            NodeID = Engine.TreeHierarchy.Insert()
            If NodeID > 0 Then Item.NodeID = NodeID Else Done = False
        Next
        Return Done
    End Function

    ''' <summary>
    ''' Writes the listed nodes (insert or update); True when all were written.
    ''' </summary>
    Public Function Update(ByRef List As csDtoTreeHierarchyList) As Boolean
        Dim Done As Boolean = True
        If List Is Nothing OrElse List.Item Is Nothing Then Return True
        For Each Item As csDtoTreeHierarchyItem In List.Item
            If Item Is Nothing Then Continue For
            ItemSet(Item)
            If Engine.TreeHierarchy.Update() Then Done = False
        Next
        Return Done
    End Function
End Class

Partial Public Class csDtoProduct

    Public Function Uninstall(ByVal ProductCode As String) As Boolean
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    ''' <summary>
    ''' Clears every stored product serialisation (csSystem.SerialisationClearAll).
    ''' </summary>
    Public Function SerializeClearAll() As Boolean
        Engine.System.SerialisationClearAll()
        Return True
    End Function

    Public Function SerializeFentenoValidation(ByRef pModule As csDtoProductModuleItem, ByRef ErrorMessage As String) As Boolean
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function SerializeModule(ByRef pModule As csDtoProductModuleItem) As Boolean
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function Find(ByVal ProductCode As String, ByVal GetIcons As Boolean) As csDtoProductItem
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    ''' <summary>
    ''' True when the product code is a valid product (the engine's check reports False then).
    ''' </summary>
    Public Function IsValid(ByVal ProductCode As String) As Boolean
        Return Not Alchemy.Product.Check(ProductCode)
    End Function

    ''' <summary>
    ''' The products; without arguments with icons, of the active connections only (the
    ''' gateway's defaults).
    ''' </summary>
    Public Function ListGet(Optional ByVal GetIcons As Boolean = True, Optional ByVal BeforeLogonMode As Boolean = False, Optional ByVal ActiveConnectionsOnly As Boolean = True, Optional ByVal RemoveSubConnections As Boolean = False) As csDtoProductList
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    ''' <summary>
    ''' Runs the SQL on the current product's connection.
    ''' </summary>
    Public Sub ConnectionExecute(ByVal SQLcmd As String, Optional ByVal CommitRequired As Boolean = False)
        Alchemy.ControlTags.ConnectionExecute(SQLcmd, CommitRequired)
    End Sub

    Public Function ConnectionEngine() As csEngineConstants.LS_CONNECTION
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function ConnectionPoolsActive() As Boolean
        Return Alchemy.ControlTags.ConnectionPoolActive()
    End Function

    Public Function ControlTagSectionExecute(ByVal Buffer As String) As Boolean
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function DirectoryImageGet(ByRef Item As csDtoProductDirectoryItem) As Boolean
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function DirectoryImageSet(ByRef Item As csDtoProductDirectoryItem) As Boolean
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function DirectoryComparison(ByRef InstalledList As csDtoProductDirectoryList, ByRef UpdateList As csDtoProductDirectoryList) As Boolean
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function DirectoryDetailsGet(ByVal FentenoDirectory As String, ByVal FentenoProductFile As String, ByRef Item As csDtoProductDirectoryItem) As Boolean
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function DirectoryListGet(ByVal SearchDirectories As String()) As csDtoProductDirectoryList
        Throw New NotImplementedException("query engine core, issue 4")
    End Function
End Class

Partial Public Class csDtoTable
    Public Function ListGet(ByVal ProductCode As String) As csDtoTableList
        Throw New NotImplementedException("query engine core, issue 4")
    End Function
End Class

Partial Public Class csDtoTree
    Public Function ListBranchGet(ByRef pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pTreeList As csDtoTreeList, ByVal IncludeHeader As Boolean) As csDtoQueryFeedBackList
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function ListGet(ByRef pQueryItem As csDtoQueryItem, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function ListRecursiveGet(ByRef pQueryItem As csDtoQueryItem, ByRef pTreeRecursiveList As csDtoTreeRecursiveList, Optional ByVal DepthLimit As Short = 0) As csDtoQueryFeedBackList
        Throw New NotImplementedException("query engine core, issue 4")
    End Function
End Class

Partial Public Class csDtoQuery
    Public Function SuperFieldValuesGet(ByVal ProductCode As String, ByRef pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList) As csDtoQueryFeedBackList
        Throw New NotImplementedException("query engine core, issue 4")
    End Function

    Public Function BufferGet(ByVal pQueryItem As csDtoQueryItem, ByRef Buffer As String) As csDtoQueryFeedBackList
        Throw New NotImplementedException("query engine core, issue 4")
    End Function
End Class

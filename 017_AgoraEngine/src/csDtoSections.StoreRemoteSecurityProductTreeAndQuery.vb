' Members of the DTO sections (csDtoSections.vb) that the gateway (018) and the web service (036)
' call. Each wraps the engine's own public class (csServer, csConfig, csSystem, csSercurityView,
' csUser, csTreeHierarchy, csEMailPopulator) and maps its records to the DTOs. The members that
' need the query engine core reach it through Alchemy (csAlchemyPublic and its csAlchemyBase).

Partial Public Class csDtoSystem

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
        ' A group ending in "-" is one of the engine's tag prefixes (as AGULOG-, whose keys go on
        ' with the session and ":" the action): the code follows it straight.
        If Trim(Group).EndsWith("-") Then Return Trim(Group) & Trim(Code)
        Return Trim(Group) & ":" & Trim(Code)
    End Function

    ''' <summary>
    ''' The record the register read last, as an item of the group.
    ''' </summary>
    Private Function ItemGet(ByVal Group As String) As csDtoStoreServerItem
        Dim Item As New csDtoStoreServerItem
        Item.Group = Trim(Group)
        Item.Code = Mid(Engine.Server.KeyID, Len(KeyGet(Group, "")) + 1)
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

Partial Public Class csDtoProduct

    ''' <summary>
    ''' Uninstalls a product of the connection list (not Vision): deletes its definition folder
    ''' from the product directory and its connection settings (AL_CON, AL_CON_SUB), closes its
    ''' connections and leaves them disabled, and marks a loaded definition for termination. False
    ''' when the code is no product installed in the product directory or its folder can't be
    ''' deleted.
    ''' </summary>
    Public Function Uninstall(ByVal ProductCode As String) As Boolean
        Dim Base = Engine.EngineBase
        Dim Code As String = UCase(Trim(ProductCode & ""))
        Dim Folder As String = ""
        If Code = "" Or Code = "VISION" Then Return False
        For c As Short = 1 To Base.curcon.Count
            If UCase(Trim(Base.curcon.Item(c).ProductCode)) = Code And Base.curcon.Item(c).SubConnection.Id = 0 Then Folder = Base.curcon.Item(c).Directory
        Next
        If Trim(Folder) = "" OrElse Not Base.DirExists(Folder) Then Return False
        Base.DirDelete(Folder)
        If Base.DirExists(Folder) Then Return False

        Dim Keys As New List(Of String())
        For Each Group As String In {"AL_CON", "AL_CON_SUB"}
            Base.JetClientFindGroup(Group)
            Do Until Base.JetClientFindGroupEof()
                Dim Key As String = Base.JetClientFindGroupKeyID()
                If UCase(Key).StartsWith(Code & ":") Or UCase(Key).StartsWith(Code & "|") Then Keys.Add({Group, Key})
                Base.JetClientFindGroupMoveNext()
            Loop
        Next
        For Each Key As String() In Keys
            Base.ClientDelete(Key(0), Key(1))
        Next

        For c As Short = 1 To Base.curcon.Count
            If UCase(Trim(Base.curcon.Item(c).ProductCode)) = Code Then
                Base.ConnectClose(c)
                Base.curcon.Item(c).Enabled = False
            End If
        Next
        For p As Short = 1 To curAlchemyDef.ProductCount
            If UCase(curAlchemyDef.Product(p).Code) = Code Then
                curAlchemyDef.Product(p).Enabled = False
                curAlchemyDef.Product(p).ForceTermination = True
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Clears every stored product serialisation (csSystem.SerialisationClearAll).
    ''' </summary>
    Public Function SerializeClearAll() As Boolean
        Engine.System.SerialisationClearAll()
        Return True
    End Function

    ''' <summary>
    ''' Checks a module's serial details before they are stored: the module must be one of its
    ''' product's, and its serial key must be the key the engine's serial check gives for those
    ''' details. A blank key is no serialisation (the serial check runs such a module in demo
    ''' mode) and passes. False, with ErrorMessage, when the details would be refused.
    ''' </summary>
    Public Function SerializeFentenoValidation(ByRef pModule As csDtoProductModuleItem, ByRef ErrorMessage As String) As Boolean
        Dim ConIndex, ModuleIndex As Short
        ErrorMessage = ""
        If Not SerialModuleIndexGet(pModule, ConIndex, ModuleIndex) Then
            ErrorMessage = Engine.Language.TransMes("@NOT_FOUND%", "@MODULE", CStr(If(pModule Is Nothing, 0, pModule.ModuleId)))
            Return False
        End If
        If Trim(pModule.SerialKey) = "" Then Return True
        ' The details go onto a copy of the module (arrays of its own) for the key, and the
        ' module as it stood is put back.
        Dim Saved = Engine.EngineBase.curcon.Item(ConIndex).Serial.Modules.Item(ModuleIndex)
        Dim Trial = Saved
        Trial.UserMax = CType(Saved.UserMax.Clone(), Integer())
        Trial.AppExpiryDate = CType(Saved.AppExpiryDate.Clone(), Date())
        Trial.SubModuleEnabled = CType(Saved.SubModuleEnabled.Clone(), Boolean())
        Dim Key As String
        Try
            Engine.EngineBase.curcon.Item(ConIndex).Serial.Modules.Item(ModuleIndex) = Trial
            SerialModuleDetailsPut(pModule, ConIndex, ModuleIndex)
            Key = Engine.EngineBase.SerialModuleGenerateKey(ConIndex, ModuleIndex)
        Finally
            Engine.EngineBase.curcon.Item(ConIndex).Serial.Modules.Item(ModuleIndex) = Saved
        End Try
        If Key <> Trim(pModule.SerialKey) Then
            ErrorMessage = Engine.Language.TransMes("@VIS_SERIAL_INV")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stores a module's serial details in the server register (the engine's
    ''' SerialModuleDetailsSave), then runs the serial check again, so that the engine's
    ''' products show them as it reads them back. False when the module is none of its product's.
    ''' </summary>
    Public Function SerializeModule(ByRef pModule As csDtoProductModuleItem) As Boolean
        Dim ConIndex, ModuleIndex As Short
        If Not SerialModuleIndexGet(pModule, ConIndex, ModuleIndex) Then Return False
        SerialModuleDetailsPut(pModule, ConIndex, ModuleIndex)
        Engine.EngineBase.SerialModuleDetailsSave(ConIndex, ModuleIndex)
        Engine.EngineBase.SerialOverallCheck()
        Return True
    End Function

    ''' <summary>
    ''' The connection of the module's product (FentenoCode; a main connection, no sub-connection)
    ''' and the module's number in it (by ModuleId), both from 1; False when there is none.
    ''' </summary>
    Private Function SerialModuleIndexGet(ByVal pModule As csDtoProductModuleItem, ByRef ConIndex As Short, ByRef ModuleIndex As Short) As Boolean
        If pModule Is Nothing Then Return False
        With Engine.EngineBase.curcon
            For ConIndex = 1 To .Count
                If UCase(Trim(.Item(ConIndex).ProductCode)) = UCase(Trim(pModule.FentenoCode)) And .Item(ConIndex).SubConnection.Id = 0 Then
                    For ModuleIndex = 1 To .Item(ConIndex).Serial.Modules.Count
                        If .Item(ConIndex).Serial.Modules.Item(ModuleIndex).ModuleId = pModule.ModuleId Then Return True
                    Next
                    Return False
                End If
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' Puts the DTO's serial details onto the engine's module, the way csDtoProduct.ListGet reads
    ''' them off it: one application entry per LS_APPLICATION code (the register holds codes 1 to
    ''' 20), the sub-module flags by their index. Entries the DTO does not carry stay as they are.
    ''' </summary>
    Private Sub SerialModuleDetailsPut(ByVal pModule As csDtoProductModuleItem, ByVal ConIndex As Short, ByVal ModuleIndex As Short)
        With Engine.EngineBase.curcon.Item(ConIndex).Serial.Modules.Item(ModuleIndex)
            .SerialKey = Trim(pModule.SerialKey & "")
            .ExpiryDate = pModule.ExpiryDate
            .SoftwareSupplier = pModule.SoftwareSupplier & ""
            .AuthorProductRegistration = pModule.AuthorProductRegistration & ""
            .UserConcurrentMode = pModule.UserConcurrentMode
            .Licensee = pModule.Licensee & ""
            .LicenseeNo = pModule.LicenseeNo & ""
            .BrandID = pModule.BrandID
            If pModule.WarningNoOfDays > 0 Then .WarningNoOfDays = pModule.WarningNoOfDays
            If pModule.Application IsNot Nothing Then
                For App As Integer = 1 To Math.Min(UBound(pModule.Application), UBound(.UserMax))
                    If pModule.Application(App) Is Nothing Then Continue For
                    .UserMax(App) = pModule.Application(App).UserMax
                    .AppExpiryDate(App) = pModule.Application(App).ExpiryDate
                Next
            End If
            If pModule.SubModuleEnabled IsNot Nothing Then
                For Index As Integer = 1 To Math.Min(UBound(pModule.SubModuleEnabled), Math.Min(39, CInt(csEngineConstants.LS_SERIAL_SUBMODULE.SERIAL_SUBMODULE_INDUSTRY_SECTOR_GROUPS_16)))
                    .SubModuleEnabled(Index) = pModule.SubModuleEnabled(Index)
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs the SQL on the current product's connection.
    ''' </summary>
    Public Sub ConnectionExecute(ByVal SQLcmd As String, Optional ByVal CommitRequired As Boolean = False)
        Alchemy.ControlTags.ConnectionExecute(SQLcmd, CommitRequired)
    End Sub

    ''' <summary>
    ''' The database engine of the current product's connection (IS_NONE when none is current).
    ''' </summary>
    Public Function ConnectionEngine() As csEngineConstants.LS_CONNECTION
        Return Alchemy.Product.ConnectionEngine()
    End Function

    Public Function ConnectionPoolsActive() As Boolean
        Return Alchemy.ControlTags.ConnectionPoolActive()
    End Function

    ''' <summary>
    ''' Runs a control-tag section (the engine's AlchemyControlTagsProductControlTagsSql) on the
    ''' current product, else on the product of the primary connection. True when it ran without
    ''' a failure.
    ''' </summary>
    Public Function ControlTagSectionExecute(ByVal Buffer As String) As Boolean
        With Alchemy.AlchemyBase
            If .AlchemyProductCodeIndexCheck() AndAlso .AlchemyProductFind(Engine.EngineBase.curcon.Item(Engine.EngineBase.curcon.PrimaryIndex).ProductCode, True) Then Return False
            Return Not .AlchemyControlTagsProductControlTagsSql(Buffer)
        End With
    End Function

    ''' <summary>
    ''' Packs the product's definition folder (Item.Directory, with its sub-folders) as a zip into
    ''' Item.ZippedDirectoryImage. False when the folder is not there or can't be packed.
    ''' </summary>
    Public Function DirectoryImageGet(ByRef Item As csDtoProductDirectoryItem) As Boolean
        Dim Base = Engine.EngineBase
        If Item Is Nothing OrElse Not Base.DirExists(Base.FilePathGroom(Item.Directory)) Then Return False
        Dim Folder As String = Base.FilePathGroom(Item.Directory)
        Dim ZipFile As String = IO.Path.GetTempFileName()
        Try
            If Base.ZipDirectoryCompress(ZipFile, Folder) Then Return False
            Item.ZippedDirectoryImage = IO.File.ReadAllBytes(ZipFile)
            Return True
        Finally
            IO.File.Delete(ZipFile)
        End Try
    End Function

    ''' <summary>
    ''' Installs a packed definition folder (Item.ZippedDirectoryImage, from DirectoryImageGet) in
    ''' the engine's product directory, under the folder's own name (else the product code), in
    ''' place of the one there; Item.Directory then names it. The engine takes the product into its
    ''' connections at its next start. False when there is no image, it can't be unpacked, or it
    ''' holds no product definition file.
    ''' </summary>
    Public Function DirectoryImageSet(ByRef Item As csDtoProductDirectoryItem) As Boolean
        If Item Is Nothing OrElse Item.ZippedDirectoryImage Is Nothing OrElse Item.ZippedDirectoryImage.Length = 0 Then Return False
        Dim Base = Engine.EngineBase
        Dim Name As String = IO.Path.GetFileName(Base.FilePathGroom(Item.Directory).TrimEnd("/"c, "\"c))
        If Trim(Name) = "" Then Name = Trim(Item.Code)
        If Name = "" Then Return False
        Dim Folder As String = Base.FilePathGroom(Base.AlchemyDirectoryGet(False) & Name, True)
        Dim ZipFile As String = IO.Path.GetTempFileName()
        Try
            IO.File.WriteAllBytes(ZipFile, Item.ZippedDirectoryImage)
            Base.DirDelete(Folder)
            Base.DirMake(Folder)
            If Base.ZipDirectoryUnCompress(ZipFile, Folder, Folder) Then Return False
        Finally
            IO.File.Delete(ZipFile)
        End Try
        If IO.Directory.GetFiles(Folder, "*.PRO").Length = 0 Then
            Base.DirDelete(Folder)
            Return False
        End If
        Item.Directory = Folder
        Return True
    End Function

    ''' <summary>
    ''' Compares the products of an update folder with those installed and sets each update item's
    ''' Compare (and Action IS_UPDATE for a new or newer one): not installed; a newer version (a
    ''' higher version number, or the same version built later); the same; an older one; or
    ''' incompatible, when it needs a newer application than the installed list's. False when a
    ''' list is missing.
    ''' </summary>
    Public Function DirectoryComparison(ByRef InstalledList As csDtoProductDirectoryList, ByRef UpdateList As csDtoProductDirectoryList) As Boolean
        If InstalledList Is Nothing Or UpdateList Is Nothing Then Return False
        If UpdateList.Item Is Nothing Then Return True
        Dim Base = Engine.EngineBase
        For Each Update As csDtoProductDirectoryItem In UpdateList.Item
            Dim Code As String = UCase(Trim(Update.Code))
            Dim Installed As csDtoProductDirectoryItem = Nothing
            If InstalledList.Item IsNot Nothing Then Installed = Array.Find(InstalledList.Item, Function(i) UCase(Trim(i.Code)) = Code)
            Update.Action = csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_ACTION.IS_NONE
            If Trim(Update.BaseApplicationVersion) <> "" And Trim(InstalledList.CurrentApplicationVersion) <> "" AndAlso
               Base.ValDouble(Update.BaseApplicationVersion) > Base.ValDouble(InstalledList.CurrentApplicationVersion) Then
                Update.Compare = csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.IS_INCOMPATIABLE
                Continue For
            End If
            If Installed Is Nothing Then
                Update.Compare = csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.IS_NOT_INSTALLED
            Else
                Dim Newer As Double = Base.ValDouble(Update.Version) - Base.ValDouble(Installed.Version)
                If Newer = 0 Then Newer = Update.BuildDate.CompareTo(Installed.BuildDate)
                Select Case Math.Sign(Newer)
                    Case 1 : Update.Compare = csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.IS_NEW_VERSION
                    Case 0 : Update.Compare = csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.IS_SAME_VERSION
                    Case Else : Update.Compare = csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.IS_OLD_VERSION
                End Select
            End If
            If Update.Compare = csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.IS_NOT_INSTALLED Or
               Update.Compare = csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.IS_NEW_VERSION Then
                Update.Action = csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_ACTION.IS_UPDATE
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' The details of a product definition file (FentenoProductFile in FentenoDirectory), in the
    ''' layout the engine's ConnectSettingsLoad reads, and the icons of the folder's Graphics
    ''' (Icon.ico, Icon2.ico). False when the file is not there or is no product definition.
    ''' </summary>
    Public Function DirectoryDetailsGet(ByVal FentenoDirectory As String, ByVal FentenoProductFile As String, ByRef Item As csDtoProductDirectoryItem) As Boolean
        Dim Base = Engine.EngineBase
        Dim Folder As String = Base.FilePathGroom(FentenoDirectory, True)
        Dim FileName As String = Folder & IO.Path.GetFileName(Base.FilePathGroom(FentenoProductFile))
        Dim BinFile As New csAlchemyDataLinkBinaryFile
        Dim Header As New csAlchemyDataLinkBinaryFile_PRODUCT_HEADER_STRUCT(BinFile)
        Dim Product As New csAlchemyDataLinkBinaryFile_PRODUCT_STRUCT(BinFile)
        Dim Reader As IO.BinaryReader = Nothing
        Try
            Reader = New IO.BinaryReader(IO.File.OpenRead(FileName))
            Header.GetFromFile(Reader)
            If Header.HeaderTag <> "RENVEREX ALCHEMY PRODUCT DEF" Then Return False
            Product.GetFromFile(Reader)
        Catch ex As Exception
            Base.LogMessage("DirectoryDetailsGet", "FileName=" & FileName & " Error=" & ex.Message)
            Return False
        Finally
            If Reader IsNot Nothing Then Reader.Close()
        End Try
        If Item Is Nothing Then Item = New csDtoProductDirectoryItem
        Item.Code = Trim(Product.Code)
        Item.Description = Base.TranslateMesPlus(Trim(Product.Description))
        Item.Version = Trim(Product.Version)
        Item.BuildDate = Product.Compiled
        Item.Comments = Product.Comments & ""
        Item.Author = Base.TranslateMesPlus(Trim(Product.Author & ""))
        Item.BaseApplicationVersion = Trim(Product.BaseVersion & "")
        Item.Platforms = UCase(Trim(Product.Platforms))
        Item.SerialIndex = Product.SerialIndex
        Item.Flags = Trim(CStr(Product.Reserve6(1)) & "")
        Item.Directory = Folder
        Item.ProductFilename = IO.Path.GetFileName(FileName)
        Dim Icons As String() = {Base.FilePathGroom(Folder & "Graphics\Icon.ico"), Base.FilePathGroom(Folder & "Graphics\Icon2.ico")}
        For i As Integer = 0 To 1
            If Not IO.File.Exists(Icons(i)) Then Icons(i) = ""
        Next
        If Icons(0) = "" Then Icons(0) = Icons(1)
        If Icons(1) = "" Then Icons(1) = Icons(0)
        If Icons(0) <> "" Then
            Item.Branding.IconSmall = IO.File.ReadAllBytes(Icons(0))
            Item.Branding.IconLarge = IO.File.ReadAllBytes(Icons(1))
        End If
        Return True
    End Function

    ''' <summary>
    ''' The product definition files (*.PRO) in the product folders of each search directory ("" is
    ''' the engine's own product directory), found by the engine's walk of a product directory,
    ''' each with its details; CurrentApplicationVersion is the engine's.
    ''' </summary>
    Public Function DirectoryListGet(ByVal SearchDirectories As String()) As csDtoProductDirectoryList
        Dim Base = Engine.EngineBase
        Dim List As New csDtoProductDirectoryList
        Dim Items As New List(Of csDtoProductDirectoryItem)
        List.CurrentApplicationVersion = Base.ApplicationVersion()
        If SearchDirectories IsNot Nothing Then
            For Each Search As String In SearchDirectories
                Dim Folder As String = Trim(Search & "")
                If Folder = "" Then Folder = Base.AlchemyDirectoryGet(False)
                Folder = Base.FilePathGroom(Folder, True)
                Dim Files() As String = {""}, Folders() As String = {""}
                Dim Count As Short
                Base.AlchemyDirectoryProductList(Files, Folders, Count, "PRO", Folder)
                For f As Integer = 1 To Count
                    Dim Item As New csDtoProductDirectoryItem
                    If DirectoryDetailsGet(Folders(f), IO.Path.GetFileName(Files(f)), Item) Then Items.Add(Item)
                Next
            Next
        End If
        List.Item = Items.ToArray()
        Return List
    End Function
End Class

Partial Public Class csDtoTree
    ''' <summary>
    ''' The nodes below a node of the query's table: pCodePath "" (or the table's code) gives the
    ''' table's own fields, each with the details that the field details of the query give it; a
    ''' field's code path gives what lies below it (nothing: the definition read from the
    ''' catalogue holds no joins). Header fields only with IncludeHeader.
    ''' </summary>
    Public Function ListBranchGet(ByRef pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pTreeList As csDtoTreeList, ByVal IncludeHeader As Boolean) As csDtoQueryFeedBackList
        Dim FeedBack As New csDtoQueryFeedBackList
        Dim Items As New List(Of csDtoTreeItem)
        pTreeList = New csDtoTreeList
        Try
            FeedBack = Query.TransferQueryToAlchemy(pQueryItem, csDtoQuery.LS_QUERY_VALIDATION.IS_LEVEL_3_TABLE, True)
            If FeedBack.Item IsNot Nothing Then Return FeedBack
            With Alchemy.AlchemyBase
                pTreeList.Product.Code = .AlchemyProductCode()
                pTreeList.Product.FentenoCode = .AlchemyProductCodeBase()
                pTreeList.Product.AlriVikubCode = Alchemy.Product.SubCode
                pTreeList.Product.Description = .AlchemyProductDescription()
                pTreeList.Table.Code = .AlchemyTableCodeInternal()
                pTreeList.Table.UserCode = .AlchemyTableCodeUser()
                pTreeList.Table.Description = .AlchemyTableDescription()
                pTreeList.Table.DescriptionExtended = .AlchemyTableDescriptionExtended()
                pTreeList.QueryMode = pQueryItem.QueryMode
                If pCodePath <> "" And UCase(pCodePath) <> UCase(pTreeList.Table.Code) Then Return FeedBack
                Dim Table As LE_ALCHEMY_TABLE_ITEM_STRUCT = curAlchemyDef.Product(.gProductCurrent).Table(curAlchemyDef.Product(.gProductCurrent).TableCurrent)
                For f As Integer = 1 To Table.ItemCount
                    Dim Field As csDtoFieldItem = Nothing
                    Query.FieldTranferDetails(Table.InternalCode & "." & Table.Item(f).Code, pQueryItem.QueryMode, Field)
                    If Field.Rules.IsHeader And Not IncludeHeader Then Continue For
                    Dim Item As New csDtoTreeItem
                    Item.CodePathParent = pCodePath
                    Item.CodePath = Field.CodePath
                    Item.Description = Field.Description
                    Item.DescriptionWithPath = Field.DescriptionWithPath
                    Item.Category = TreeCategoryOf(Field.Category)
                    Item.Table.Code = Field.Table.Code
                    Item.Table.UserCode = Field.Table.UserCode
                    Item.Table.Description = Field.Table.Description
                    Item.Depth = Field.Attributes.Depth
                    Item.IsMeasure = Field.Attributes.IsMeasure
                    Item.IsSpecial = Field.Attributes.IsSpecial
                    Item.IsJoin = Field.Rules.IsJoin
                    Item.IsHeader = Field.Rules.IsHeader
                    Item.DataType = Field.DataType
                    Item.Length = Field.Attributes.MaxLength
                    Item.LookupCategory = Field.Attributes.LookupCategory
                    Items.Add(Item)
                Next
            End With
            If Items.Count > 0 Then pTreeList.Item = Items.ToArray()
        Catch ex As Exception
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "", pQueryItem.ProductCode)
        End Try
        Return FeedBack
    End Function

    Private Shared Function TreeCategoryOf(ByVal Category As csDtoFieldItem.LS_FIELD_CATEGORY) As LS_TREE_NODE_CATEGORY
        Select Case Category
            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_JOIN : Return LS_TREE_NODE_CATEGORY.IS_JOIN
            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_JOIN_LOOKUP : Return LS_TREE_NODE_CATEGORY.IS_JOIN_LOOKUP
            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_GROUP_START : Return LS_TREE_NODE_CATEGORY.IS_GROUP_START
            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_GROUP_END : Return LS_TREE_NODE_CATEGORY.IS_GROUP_END
            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_SUPER_FIELD, csDtoFieldItem.LS_FIELD_CATEGORY.IS_TABLE_MODIFIER : Return LS_TREE_NODE_CATEGORY.IS_SUPER_FIELD
            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_HIERARCHY : Return LS_TREE_NODE_CATEGORY.IS_HIERARCHY
            Case csDtoFieldItem.LS_FIELD_CATEGORY.IS_UDO : Return LS_TREE_NODE_CATEGORY.IS_UDO
            Case Else : Return LS_TREE_NODE_CATEGORY.IS_NORMAL
        End Select
    End Function

    ''' <summary>
    ''' The top nodes of the query's table, headers included.
    ''' </summary>
    Public Function ListGet(ByRef pQueryItem As csDtoQueryItem, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
        Return ListBranchGet(pQueryItem, "", pTreeList, True)
    End Function

    ''' <summary>
    ''' The query's table with all its nodes, each with the branch below it (empty: the
    ''' definition read from the catalogue holds no joins), to DepthLimit levels (0 for all).
    ''' </summary>
    Public Function ListRecursiveGet(ByRef pQueryItem As csDtoQueryItem, ByRef pTreeRecursiveList As csDtoTreeRecursiveList, Optional ByVal DepthLimit As Short = 0) As csDtoQueryFeedBackList
        Dim TreeList As csDtoTreeList = Nothing
        Dim FeedBack As csDtoQueryFeedBackList = ListBranchGet(pQueryItem, "", TreeList, True)
        Dim Items As New List(Of csDtoTreeRecursiveItem)
        pTreeRecursiveList = New csDtoTreeRecursiveList
        If FeedBack.Item IsNot Nothing Then Return FeedBack
        pTreeRecursiveList.ProductCode = TreeList.Product.Code
        pTreeRecursiveList.TableCode = TreeList.Table.Code
        pTreeRecursiveList.TableUserCode = TreeList.Table.UserCode
        pTreeRecursiveList.TableDescription = TreeList.Table.Description
        pTreeRecursiveList.TableVisible = Alchemy.AlchemyBase.AlchemyTableVisible(True, False)
        pTreeRecursiveList.QueryMode = TreeList.QueryMode
        pTreeRecursiveList.DepthLimit = DepthLimit
        If TreeList.Item IsNot Nothing Then
            For Each Node As csDtoTreeItem In TreeList.Item
                Dim Item As New csDtoTreeRecursiveItem
                Item.CodePath = Node.CodePath
                Item.Description = Node.Description
                Item.DescriptionWithPath = Node.DescriptionWithPath
                Item.Category = Node.Category
                Item.IsMeasure = Node.IsMeasure
                Item.IsSpecial = Node.IsSpecial
                Item.IsJoin = Node.IsJoin
                Item.DataType = Node.DataType
                Item.Length = Node.Length
                Item.Item.TableCode = Node.Table.Code
                Items.Add(Item)
            Next
            pTreeRecursiveList.Item = Items.ToArray()
        End If
        pTreeRecursiveList.NodeCount = Items.Count
        Return FeedBack
    End Function
End Class

Partial Public Class csDtoQuery
    ''' <summary>
    ''' The values of the product's super fields (the fields of its super table, as its mandatory
    ''' super filters list them): each distinct value its table holds, with its code path.
    ''' </summary>
    Public Function SuperFieldValuesGet(ByVal ProductCode As String, ByRef pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList) As csDtoQueryFeedBackList
        Dim FeedBack As csDtoQueryFeedBackList
        Dim CodePath As String = ""
        Dim CodePaths As New List(Of String)
        pQuerySuperFieldValueList = New csDtoQuerySuperFieldValueList
        Try
            FeedBack = TransferQueryToAlchemy(New csDtoQueryItem(LS_QUERY_MODE.IS_SUMMARY_REPORT, ProductCode, ""), LS_QUERY_VALIDATION.IS_LEVEL_1_PRODUCT, False)
            If FeedBack.Item IsNot Nothing Then Return FeedBack
            With Alchemy.AlchemyBase
                .AlchemyFieldManditoryFilterStart(True)
                Do Until .AlchemyFieldManditoryFilterGet(CodePath)
                    If .AlchemyFieldIsSuper(CodePath) Then CodePaths.Add(CodePath)
                Loop
                For Each CodePath In CodePaths
                    Dim Lookup As csDtoLookup = .AlchemyFieldLookupWindow(CodePath, "", "", "")
                    If Lookup Is Nothing Then Continue For
                    For Each Value As csDtoLookupDynamicListItem In CType(Lookup.Details, csDtoLookupDynamicList).Item
                        Dim Item As csDtoQuerySuperFieldValueItem = pQuerySuperFieldValueList.Add()
                        Item.CodePath = CodePath
                        Item.Code = Value.FilterCode
                        Item.Description = Value.Value(Value.Value.Length - 1)
                    Next
                Next
            End With
        Catch ex As Exception
            FeedBack = New csDtoQueryFeedBackList
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "", ProductCode)
        End Try
        Return FeedBack
    End Function

    ''' <summary>
    ''' The query as the tagged buffer that BufferSet reads, once the engine has taken the query as
    ''' it stands: mode, product, table, formatting flag, each filter (code path, index, its values
    ''' in the engine's value form, an action and the upper-case function written into the first)
    ''' and each output (code path, index, function, sort, format, reverse sign, tag).
    ''' </summary>
    Public Function BufferGet(ByVal pQueryItem As csDtoQueryItem, ByRef Buffer As String) As csDtoQueryFeedBackList
        Buffer = ""
        Dim FeedBack As csDtoQueryFeedBackList = TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_ALL, False)
        If FeedBack.Item IsNot Nothing Then Return FeedBack
        Dim Qt As String = Chr(34)
        Dim Name As String = ""
        Select Case pQueryItem.QueryMode
            Case LS_QUERY_MODE.IS_SUMMARY_LINK : Name = "SUMMARY LINK"
            Case LS_QUERY_MODE.IS_SUMMARY_REPORT : Name = "SUMMARY REPORT"
            Case LS_QUERY_MODE.IS_DETAIL_REPORT : Name = "DETAIL REPORT"
            Case LS_QUERY_MODE.IS_DATA_LINK : Name = "DATA LINK"
            Case LS_QUERY_MODE.IS_TASK : Name = "TASK"
        End Select
        Dim Text As New System.Text.StringBuilder("<FentenoQuery>")
        Text.Append("<Mode>" & Name & "</Mode><Product>" & pQueryItem.ProductCode & "</Product><Table>" & pQueryItem.TableCode & "</Table>")
        Text.Append("<Formatting>" & If(pQueryItem.OutputList.UseFormats, "1", "0") & "</Formatting>" & vbCrLf & "<FilterList>" & vbCrLf)
        If pQueryItem.FilterList.Item IsNot Nothing Then
            For Each f As csDtoQueryFilterItem In pQueryItem.FilterList.Item
                Dim Value1 As String = f.Value(0)
                Dim Value2 As String = If(f.Value.Length > 1, f.Value(1), "")
                Select Case f.Action
                    Case LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL, LS_QUERY_FILTER_ACTION.IS_NOT_BETWEEN, LS_QUERY_FILTER_ACTION.IS_NOT_LIKE : Value1 = "<>" & Value1
                    Case LS_QUERY_FILTER_ACTION.IS_LESS_THAN : Value1 = "<" & Value1
                    Case LS_QUERY_FILTER_ACTION.IS_LESS_THAN_OR_EQUAL_TO : Value1 = "<=" & Value1
                    Case LS_QUERY_FILTER_ACTION.IS_GREATER_THAN : Value1 = ">" & Value1
                    Case LS_QUERY_FILTER_ACTION.IS_GREATER_THAN_EQUAL_TO : Value1 = ">=" & Value1
                End Select
                If f.Action <> LS_QUERY_FILTER_ACTION.IS_NONE Then
                    If f.Action <> LS_QUERY_FILTER_ACTION.IS_BETWEEN And f.Action <> LS_QUERY_FILTER_ACTION.IS_NOT_BETWEEN Then Value2 = ""
                    If f.ApplyFunction = LS_QUERY_FILTER_FUNCTION.IS_UPPER Then Value1 = "^" & Value1
                End If
                Text.Append("<Item><CodePath>" & f.CodePath & "</CodePath><Index>" & f.Index & "</Index><Value1>" & Value1 & "</Value1><Value2>" & Value2 & "</Value2></Item>" & vbCrLf)
            Next
        End If
        Text.Append("</FilterList>" & vbCrLf & "<OutputList>" & vbCrLf)
        If pQueryItem.OutputList.Item IsNot Nothing Then
            For Each o As csDtoQueryOutputItem In pQueryItem.OutputList.Item
                Select Case o.ExtractType
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE : Name = "NONE"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM : Name = "SUM"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_COUNT : Name = "COUNT"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_AVERAGE : Name = "AVERAGE"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MIN : Name = "MIN"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MAX : Name = "MAX"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_AVERAGE : Name = "DISTINCT AVERAGE"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_COUNT : Name = "DISTINCT COUNT"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_SUM : Name = "DISTINCT SUM"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_LOOKUP_CODE : Name = "LOOKUP CODE"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_LOOKUP_DESC : Name = "LOOKUP DESCRIPTION"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_LOOKUP_SHORT_DESC : Name = "LOOKUP SHORT DESCRIPTION"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_1 To LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_9 : Name = "HIERARCHY LEVEL " & (o.ExtractType - 200)
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_N : Name = "HIERARCHY LEVEL N"
                    Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_X : Name = "HIERARCHY LEVEL X"
                    Case Else : Name = CStr(CInt(o.ExtractType))
                End Select
                Text.Append("<Item><CodePath>" & o.CodePath & "</CodePath><Index>" & o.Index & "</Index><Function>" & Name & "</Function>")
                ' BufferSet reads the sort's priority as what stands between "<Sort" and "</Sort>" once
                ' its direction is taken out.
                Text.Append("<Sort <Direction=" & Qt & If(o.SortMode = LS_QUERY_OUTPUT_SORT.IS_DESCENDING, "DESCENDING", "ASCENDING") & Qt & " " & o.SortIndex & "</Sort>")
                Text.Append("<Format>" & o.Format & "</Format><ReverseSign>" & If(o.ReverseSign, "1", "0") & "</ReverseSign><OutputTag>" & o.Tag & "</OutputTag></Item>" & vbCrLf)
            Next
        End If
        Buffer = Text.Append("</OutputList>" & vbCrLf & "</FentenoQuery>").ToString
        Return FeedBack
    End Function
End Class

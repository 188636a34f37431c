' Synchronises the register's per-product connection settings with the product definition files
' found in the alchemy directory, then builds the in-memory connection list curcon from them.
' ConnectSettingsLoad reads each file's header and root product and writes its fields into group
' AL_CON under keys made of the product code, a colon and a field name. It gathers products and
' their subconnections into a local 0-based list whose slot 0 is kept for Vision, applies and then
' deletes one-time overrides from AL_CON_IMP, and copies the list into curcon shifted up by one.
' When a recompile is flagged, ConnectSettingsCleanup removes AL_CON keys whose product prefix is
' not in curcon, so it must run after curcon is rebuilt. ConnectSettingsGroupSubConnectionKey
' builds the keys that hold subconnection settings in AL_CON_SUB.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Data.SqlClient
Imports Xceed
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Xceed.Zip
Imports Xceed.Compression
Imports Xceed.FileSystem

Partial Friend Class csEngineBase
	Inherits csEngineBaseGlobals
	
    ''' <summary>
    ''' Returns False when it runs to the end and True only when an exception reaches the outer
    ''' handler; a bad definition file is logged and skipped instead. Every branch here treats a
    ''' True result from ClientFind as the key being absent, and False as ClientData holding the
    ''' stored value.
    ''' </summary>
    Public Function ConnectSettingsLoad() As Boolean
        Const cProcName As String = "ConnectSettingsLoad"

        ' con keeps Vision in Item(0) and every other product and subconnection from Item(1) to
        ' Item(Count); Count starts at 0 because the structure is a fresh local.
        Dim con As RENVEREX_CONNECTION_SYNC_LIST_STRUCT
        Dim ChkI As Short
        Dim PE As BinaryReader
        Dim I As Short

        ' Set when any product is new, has a changed compile date, lacks an Enabled key or has
        ' CompileForce set to yes; it becomes curcon.NeedsAlchemyRecompile and decides whether
        ' cleanup runs.
        Dim AlchemyRescanNeeded As Boolean

        Dim ClientData As String
        ' False until DefinationImportDone is stored as yes at the end of a load, which forces
        ' every product's full connection record to be rewritten on that first run.
        Dim DefImportDone As Boolean
        Dim SyncIndex As Short
        Dim ChkKey As String
        Dim ChkI2 As Boolean
        Dim SubCount As Short

        Try
            Dim ConnectionProductCodes(0) As String
            Dim ConnectionProductDirectories(0) As String
            Dim ConnectionProductDirectoriesCount As Short
            Dim Platform As String

            ConnectionProductCodes(0) = ""
            ConnectionProductDirectories(0) = ""

            ChkKey = ""
            Platform = ""
            ClientData = ""

            Dim alchemyPDF As New csAlchemyDataLinkBinaryFile
            Dim alchemyPDFH As New csAlchemyDataLinkBinaryFile_PRODUCT_HEADER_STRUCT(alchemyPDF)
            Dim alchemyPDFP As New csAlchemyDataLinkBinaryFile_PRODUCT_STRUCT(New csAlchemyDataLinkBinaryFile)

            PE = Nothing

            'reset connection manager data
            curcon = Nothing

            'check if we already done this once
            If ClientFind("LS_ALC", "DefinationImportDone", ClientData) Then
                DefImportDone = False
            Else
                DefImportDone = IsYes(ClientData)
            End If

            'force vision for libary product
            ReDim Preserve con.Item(0)
            ' Item(0) is reserved for Vision even when no Vision definition file exists; a Vision
            ' file only supplies the directory for this entry.
            con.Item(0).Code = "Vision"

            'get a list of product definition files in the alchemy directory if any at all
            AlchemyDirectoryProductList(ConnectionProductCodes, ConnectionProductDirectories, ConnectionProductDirectoriesCount, "PRO", "")
            ' Zero files is only logged: the loop is skipped and curcon ends up with the Vision
            ' entry alone.
            If ConnectionProductDirectoriesCount = 0 Then
                SystemWarning(cProcName, "No DataLinks were found in directory!!")
            End If

            AlchemyRescanNeeded = False
            ' Indexes 1 to the count are read; the ConnectionProductCodes entry is what gets
            ' opened as the file path, and the matching ConnectionProductDirectories entry becomes
            ' the directory.
            For ChkI = 1 To ConnectionProductDirectoriesCount

                'open file
                Try
                    PE = New BinaryReader(File.OpenRead(ConnectionProductCodes(ChkI)))

                    'get header to check if valid file
                    alchemyPDFH.GetFromFile(PE)
                    ' A wrong header tag skips the file before the product struct is read, so
                    ' nothing from it reaches the register.
                    If alchemyPDFH.HeaderTag <> "RENVEREX ALCHEMY PRODUCT DEF" Then
                        SystemWarning(cProcName, "Invalid product definition file format" & vbLf & "FileName=" & ConnectionProductCodes(ChkI))
                        PE.Close()
                        Continue For
                    End If

                    'get root product
                    alchemyPDFP.GetFromFile(PE)

                Catch aErr As Exception
                    ' Any read error also skips the file; the Finally below still closes the
                    ' reader and swallows errors from the close.
                    SystemWarning(cProcName, "Invalid product definition file format" & vbLf & aErr.Message & vbLf & "FileName=" & ConnectionProductCodes(ChkI))
                    Continue For
                Finally
                    Try
                        If PE IsNot Nothing Then
                            PE.Close()
                        End If
                    Catch
                    End Try
                End Try

                'check if exists if alchemy file changes product compiled is greated than alchemycompiled
                With alchemyPDFP
                    LogMessage("", "Product code " & .Code & " Version=" & .Version & " Compiled=" & Format(.Compiled, "yyyy-MM-dd HH\:mm\:ss"))

                    ' Every register key for a product is this prefix plus a field name, e.g. code
                    ' ABC gives ABC:Compiled; ConnectSettingsCleanup relies on the text before the
                    ' first colon being the product code.
                    ChkKey = .Code & ":"

                    'Check if present in register if not create it
                    If ClientFind("AL_CON", ChkKey & "Compiled", ClientData) Then
                        'this connection not present in register so create it
                        ChkI2 = False
                        ' ChkI2 False means part of the connection record is missing, so the full
                        ' record further down is rewritten.
                        AlchemyRescanNeeded = True
                        LogMessage("", "Not found in register so must be new Product")

                    Else
                        'Connection already present in register
                        ChkI2 = True

                        'Check if Alchemy Checksum Changed reset if True
                        If Format(ConvDateAllLanguages(ClientData), "yyyy-MM-dd HH\:mm\:ss") <> Format(.Compiled, "yyyy-MM-dd HH\:mm\:ss") Then
                            ' The stored Compiled date is parsed and both dates are compared as
                            ' yyyy-MM-dd HH:mm:ss text, so differences under one second are
                            ' ignored; on a mismatch the file's date is kept under Compiled2 and a
                            ' recompile is flagged.
                            ClientSetData("AL_CON", ChkKey & "Compiled2", Format(.Compiled, "yyyy-MM-dd HH\:mm\:ss"))
                            LogMessage("", "Needs recompiling in alchemy as compile date does not match " & Format(.Compiled, "yyyy-MM-dd HH\:mm\:ss"))
                            AlchemyRescanNeeded = True
                        End If

                        ' A missing Enabled key is handled like a new product: full rewrite and
                        ' recompile.
                        If ClientFind("AL_CON", ChkKey & "Enabled", ClientData) Then
                            LogMessage("", "Not found in register so must be new product. platforms=" & .Platforms)
                            ChkI2 = False
                            AlchemyRescanNeeded = True
                        End If

                        ' A missing CompileForce key changes nothing; a yes value flags a
                        ' recompile on every load, since nothing here clears it.
                        If ClientFind("AL_CON", ChkKey & "CompileForce", ClientData) Then
                            'no compile force this isn reset automatically so this setting is only used when compile is forced
                        ElseIf IsYes(ClientData) = True Then
                            AlchemyRescanNeeded = True
                        End If

                    End If

                    ' A blank code is left out of con and gets none of the writes below.
                    If Trim(.Code) = "" Then
                        'Invalid connection loaded
                        SystemWarning(cProcName, "Alchemy Invalid Defination file Product Code is blank " & vbLf & ConnectionProductCodes(ChkI))
                    Else


                        ' A missing SIndex forces the full rewrite; a differing value is updated
                        ' here, and it is written again further down in either case.
                        If ClientFind("AL_CON", ChkKey & "SIndex", ClientData) Then  ' connection record
                            ChkI2 = False
                        ElseIf .SerialIndex <> ValDouble(ClientData) Then
                            ClientSetData("AL_CON", ChkKey & "SIndex", .SerialIndex)
                        End If

                        'check Product Desc
                        If ClientFind("AL_CON", ChkKey & "ProductDesc", ClientData) Then
                            ' A missing ProductDesc also forces the full rewrite.
                            ChkI2 = False
                        Else

                            If Trim(.Description) <> Trim(ClientData) Then
                                'update old connection description if changed
                                ClientSetData("AL_CON", ChkKey & "ProductDesc", .Description)
                            End If

                        End If


                        ' The fixed connection record is rewritten when the Compiled, Enabled,
                        ' SIndex or ProductDesc key was missing, or before DefinationImportDone is
                        ' set; otherwise the stored DSN, credentials, Enabled and Visible values
                        ' are kept.
                        If ChkI2 = False Or DefImportDone = False Then
                            ClientSetData("AL_CON", ChkKey & "ProductCode", Trim(.Code))
                            ' Compiled is stamped with the current time, not the file's compile
                            ' date, which is kept under Compiled2.
                            ClientSetData("AL_CON", ChkKey & "Compiled", Format(Now, "yyyy-MM-dd HH\:mm\:ss"))
                            If DefImportDone = False And UCase(.Code) <> UCase("Vision") Then
                                ClientSetData("AL_CON", ChkKey & "Enabled", "Yes")
                            Else
                                ClientSetData("AL_CON", ChkKey & "Enabled", "Yes")
                            End If
                            ClientSetData("AL_CON", ChkKey & "Visible", "Yes")

                            'add  connection
                            ClientSetData("AL_CON", ChkKey & "DSN", Trim(.DSN))
                            ClientSetData("AL_CON", ChkKey & "Database", Trim(.Database))
                            ClientSetData("AL_CON", ChkKey & "UserID", Trim(.User))
                            ' A password starting with <.. is stored without that prefix:
                            ' Len("<..#") is 4, so Mid keeps characters from the fourth on, e.g.
                            ' <..abc becomes abc. Any other password is passed through SecretCode
                            ' first.
                            If Left(.Password, 3) = "<.." Then
                                ClientSetData("AL_CON", ChkKey & "Password", Mid(.Password, Len("<..#")))
                            Else
                                ClientSetData("AL_CON", ChkKey & "Password", SecretCode(.Password))
                            End If
                            ClientSetData("AL_CON", ChkKey & "Status", 0)
                            ClientSetData("AL_CON", ChkKey & "QueryTimeOut", .Timeout)
                            ClientSetData("AL_CON", ChkKey & "ImportDate", Format(Now, "yyyy-MM-dd HH\:mm\:ss"))

                            ' Written back into the struct so the later Platforms write stores the
                            ' same normalised text.
                            .Platforms = UCase(Trim(.Platforms))
                            ClientSetData("AL_CON", ChkKey & "Platforms", .Platforms)

                            ' Select Case True takes the first case that matches, so a platform
                            ' list naming both MSSQL and Oracle gives MSSQL; a list naming neither
                            ' is stored as the engine unchanged.
                            Select Case True
                                Case InStr(.Platforms, LS_CONNECTION_PLATFORM_MSSQL) <> 0
                                    ClientSetData("AL_CON", ChkKey & "Engine", LS_CONNECTION_PLATFORM_MSSQL)
                                Case InStr(.Platforms, LS_CONNECTION_PLATFORM_ORACLE) <> 0
                                    ClientSetData("AL_CON", ChkKey & "Engine", LS_CONNECTION_PLATFORM_ORACLE)
                                Case Else
                                    ClientSetData("AL_CON", ChkKey & "Engine", .Platforms)
                            End Select

                        End If

                        'need to update incase checksum changed
                        ClientSetData("AL_CON", ChkKey & "ProductDesc", Trim(.Description))


                        'This data can change without chnaging CheckSums
                        If UCase(.Code) = UCase("Vision") Then .Version = ApplicationVersion()
                        ' These fields are rewritten on every load whatever the checks above
                        ' found; for Vision the version comes from the running application rather
                        ' than the file.
                        ClientSetData("AL_CON", ChkKey & "Version", Trim(.Version))
                        ClientSetData("AL_CON", ChkKey & "Author", Trim(TranslateMesPlus(.Author)))
                        ClientSetData("AL_CON", ChkKey & "SqlInitialise", Trim(.SqlInitialisation))
                        ClientSetData("AL_CON", ChkKey & "SqlTerminate", Trim(.SqlTerminate))


                        ClientSetData("AL_CON", ChkKey & "SqlControlTags", Trim(.SqlControlTags))
                        ClientSetData("AL_CON", ChkKey & "SqlUserLookup", Trim(.SqlUserLookup))
                        ClientSetData("AL_CON", ChkKey & "SqlTableCheck", Trim(.SqlTableCheck))

                        ' Reserve6 slots 0 to 9 each map to a fixed key name; reordering these
                        ' lines moves values between keys.
                        ClientSetData("AL_CON", ChkKey & "SqlUserGroups", Trim(.Reserve6(0)))
                        ClientSetData("AL_CON", ChkKey & "ProFlags", Trim(.Reserve6(1)))
                        ClientSetData("AL_CON", ChkKey & "QueryEditProcess", Trim(.Reserve6(2)))
                        ClientSetData("AL_CON", ChkKey & "QueryEditPostPro", Trim(.Reserve6(3)))
                        ClientSetData("AL_CON", ChkKey & "InstallScript", Trim(.Reserve6(4)))
                        ClientSetData("AL_CON", ChkKey & "CodePathUpdate", Trim(.Reserve6(5)))
                        ClientSetData("AL_CON", ChkKey & "UserMappingValidate", Trim(.Reserve6(6)))
                        ClientSetData("AL_CON", ChkKey & "UserLogon", Trim(.Reserve6(7)))
                        ClientSetData("AL_CON", ChkKey & "UserLogoff", Trim(.Reserve6(8)))
                        ClientSetData("AL_CON", ChkKey & "SAttr", Trim(.Reserve6(9)))

                        ClientSetData("AL_CON", ChkKey & "BaseVersion", Trim(.BaseVersion))
                        ClientSetData("AL_CON", ChkKey & "HelpFile", Trim(.HelpFile))
                        ClientSetData("AL_CON", ChkKey & "SIndex", .SerialIndex)
                        ClientSetData("AL_CON", ChkKey & "MaxTreeLevel", .TreeLevel)
                        ClientSetData("AL_CON", ChkKey & "Platforms", UCase(Trim(.Platforms)))
                        ClientSetData("AL_CON", ChkKey & "Compiled2", Format(.Compiled, "yyyy-MM-dd HH\:mm\:ss"))

                        ' Vision only fills in the directory of Item(0); every other product is
                        ' appended and may be followed by its subconnections.
                        If UCase(.Code) = UCase("Vision") Then
                            'vision is special case that has no sub connections
                            con.Item(0).Directory = ConnectionProductDirectories(ChkI)
                        Else
                            'add this item to connection sync table 
                            con.Count = con.Count + 1
                            ' Count is raised before ReDim Preserve, so the new element sits at
                            ' index Count and earlier entries are kept.
                            ReDim Preserve con.Item(con.Count)
                            con.Item(con.Count).Code = alchemyPDFP.Code
                            con.Item(con.Count).Directory = ConnectionProductDirectories(ChkI)

                            ' SubMax in AL_CON_SUB gives how many subconnection numbers to try; a
                            ' missing key means none.
                            If ClientFind("AL_CON_SUB", ChkKey & "SubMax", ClientData) Then
                                SubCount = 0
                            Else
                                SubCount = Val(ClientData)
                            End If
                            If SubCount > 0 Then
                                'if connection has subconnections then work out the subconnection code
                                SyncIndex = con.Count
                                ' Numbers 1 to SubCount are tried and one whose SubDesc key is
                                ' absent is skipped, so gaps are allowed and fewer than SubCount
                                ' entries may be appended.
                                For I = 1 To SubCount
                                    ' For product ABC and I = 2 this looks up ABC|002:SubDesc,
                                    ' whose value becomes SubCode.
                                    If ClientFind("AL_CON_SUB", ConnectSettingsGroupSubConnectionKey(.Code, I, "SubDesc"), ClientData) = False Then

                                        con.Count = con.Count + 1
                                        ReDim Preserve con.Item(con.Count)
                                        con.Item(con.Count).Code = alchemyPDFP.Code
                                        con.Item(con.Count).SubID = I
                                        con.Item(con.Count).SubCode = ClientData
                                        ' A missing alias leaves SubAlias blank.
                                        If ClientFind("AL_CON_SUB", ConnectSettingsGroupSubConnectionKey(alchemyPDFP.Code, I, "SubAlias"), ClientData) = True Then
                                            ClientData = ""
                                        End If
                                        con.Item(con.Count).SubAlias = ClientData

                                        con.Item(con.Count).SubIsParent = False
                                        ' SyncIndex is the parent's index in the 0-based con list;
                                        ' it is shifted by one when copied into curcon.
                                        con.Item(con.Count).SubParentConnectionIndex = SyncIndex

                                    End If
                                Next I
                                ' The parent is marked only when at least one subconnection was
                                ' appended after it.
                                If con.Count > SyncIndex Then
                                    con.Item(SyncIndex).SubIsParent = True
                                End If
                            End If
                        End If
                    End If

                End With

            Next ChkI

            ' A Present key in AL_CON_IMP triggers a one-time import of overrides into AL_CON for
            ' each con entry; subconnections share their parent's code and so repeat the same
            ' keys. The whole group is deleted afterwards so this happens once.
            If ClientFind("AL_CON_IMP", "Present", ClientData) = False Then
                'Remove old data
                ClientDelete("AL_CON_IMP", "Present")
                For ChkI = 0 To con.Count
                    ChkKey = con.Item(ChkI).Code & ":"
                    ' DSN, Database, UserID, Password and QueryTimeOut are copied whenever the key
                    ' exists, even when blank; Engine, Enabled, Visible and Alias are copied only
                    ' when non-blank.
                    If Not ClientFind("AL_CON_IMP", ChkKey & "DSN", ClientData) Then
                        ClientSetData("AL_CON", ChkKey & "DSN", ClientData)
                    End If
                    If Not ClientFind("AL_CON_IMP", ChkKey & "Database", ClientData) Then
                        ClientSetData("AL_CON", ChkKey & "Database", ClientData)
                    End If
                    If Not ClientFind("AL_CON_IMP", ChkKey & "UserID", ClientData) Then
                        ClientSetData("AL_CON", ChkKey & "UserID", ClientData)
                    End If
                    If Not ClientFind("AL_CON_IMP", ChkKey & "Password", ClientData) Then
                        ClientSetData("AL_CON", ChkKey & "Password", ClientData)
                    End If
                    If Not ClientFind("AL_CON_IMP", ChkKey & "QueryTimeOut", ClientData) Then
                        ClientSetData("AL_CON", ChkKey & "QueryTimeOut", ClientData)
                    End If
                    If Not ClientFind("AL_CON_IMP", ChkKey & "Engine", ClientData) Then
                        If Trim(ClientData) <> "" Then
                            ClientSetData("AL_CON", ChkKey & "Engine", ClientData)
                        End If
                    End If
                    If Not ClientFind("AL_CON_IMP", ChkKey & "Enabled", ClientData) Then
                        If Trim(ClientData) <> "" Then
                            ClientSetData("AL_CON", ChkKey & "Enabled", ClientData)
                        End If
                    End If
                    If Not ClientFind("AL_CON_IMP", ChkKey & "Visible", ClientData) Then
                        If Trim(ClientData) <> "" Then
                            ClientSetData("AL_CON", ChkKey & "Visible", ClientData)
                        End If
                    End If
                    If Not ClientFind("AL_CON_IMP", ChkKey & "Alias", ClientData) Then
                        If Trim(ClientData) <> "" Then
                            ClientSetData("AL_CON", ChkKey & "Alias", ClientData)
                        End If
                    End If
                    If Not ClientFind("AL_CON_IMP", ChkKey & "Alias", ClientData) Then
                        If Trim(ClientData) <> "" Then
                            ClientSetData("AL_CON", ChkKey & "Alias", ClientData)
                        End If
                    End If
                Next ChkI
                ClientDeleteGroup("AL_CON_IMP")
            End If

            'connection list now updated

            'make copy of current sync data
            curcon.Count = con.Count + 1
            ' curcon is 1-based: con index n moves to curcon index n+1, so Vision is always item
            ' 1; with con.Count = 3 the four entries land at curcon 1 to 4.
            ReDim curcon.Item(curcon.Count)
            ' Only the element at index Count is initialised here; the loop below fills indexes 1
            ' to Count from con.
            curcon.Item(curcon.Count).Initialize()

            curcon.NeedsAlchemyRecompile = AlchemyRescanNeeded

            For I = 1 To curcon.Count
                curcon.Item(I).ProductCode = con.Item(I - 1).Code

                'store in buffer so alchemy info can be get at any time
                curcon.Item(I).SubConnection.IsParent = con.Item(I - 1).SubIsParent
                ' A parent index of 0 means no parent and stays 0; any other is shifted by one to
                ' keep pointing at the same entry, e.g. con index 3 becomes curcon index 4. Zero
                ' is free to mean none because con index 0 is Vision, which never gets
                ' subconnections.
                If con.Item(I - 1).SubParentConnectionIndex = 0 Then
                    curcon.Item(I).SubConnection.ParentConnectionIndex = 0
                Else
                    curcon.Item(I).SubConnection.ParentConnectionIndex = con.Item(I - 1).SubParentConnectionIndex + 1
                End If
                curcon.Item(I).SubConnection.Id = con.Item(I - 1).SubID
                curcon.Item(I).SubConnection.Code = con.Item(I - 1).SubCode
                curcon.Item(I).SubConnection.SubAlias = con.Item(I - 1).SubAlias

                curcon.Item(I).Directory = con.Item(I - 1).Directory
                curcon.Item(I).MergePresent = con.Item(I - 1).MergePresent
                curcon.Item(I).CompiledMerge = con.Item(I - 1).CompiledMerge
                curcon.Item(I).CompiledMerge2 = con.Item(I - 1).CompiledMerge2

            Next I

            ' Runs only after curcon has been rebuilt.
            ConnectSettinsLoadProducts()

            ' Once this is set, later loads rewrite the full record only for products with missing
            ' keys.
            If DefImportDone = False Then
                ClientSetData("LS_ALC", "DefinationImportDone", "Yes")
            End If

            ' Cleanup runs only when a recompile was flagged and compares AL_CON keys with the
            ' product codes now in curcon.
            If curcon.NeedsAlchemyRecompile = True Then
                ConnectSettingsCleanup()
            End If


        Catch aErr As Exception

            ' The failure is reported by returning True; the register may already hold some of the
            ' writes made before the error.
            SystemWarning(cProcName, "Error=" & aErr.Message)
            Return True

        End Try

    End Function

    ''' <summary>
    ''' Walks every AL_CON record and deletes each key whose text before the first colon matches no
    ''' ProductCode in curcon items 1 to Count. Deletion waits until the cursor walk has finished,
    ''' and any error jumps to L0, where it is logged and the sub ends.
    ''' </summary>
    Public Sub ConnectSettingsCleanup()
        Const cProcName As String = "ConnectSettingsCleanup"


        Dim conCount As Short
        Dim matched As Boolean
        ' Filled from index 1; index 0 stays unused.
        Dim conKeyList(0) As String
        Dim conKeyListCount As Short
        Dim conKey As String
        Dim Pos As Short
        Dim ChkI2 As Short

        ReDim conKeyList(0)

        On Error GoTo L0

        If ec.Logging Then LogMessage(cProcName, "Start")


        JetClientFindGroup("AL_CON")
        Do Until JetClientFindGroupEof()

            ' Only records reported as belonging to AL_CON are considered.
            If JetClientFindGroupGroup() = "AL_CON" Then

                Pos = InStr(JetClientFindGroupKeyID(), ":")
                ' A Pos of 0, meaning no colon, is False, so such keys are never deleted.
                If Pos Then
                    matched = False
                    conKey = Left(JetClientFindGroupKeyID(), Pos - 1)
                    ' Subconnection keys live in AL_CON_SUB and are never reached by this walk.
                    For conCount = 1 To curcon.Count
                        If curcon.Item(conCount).ProductCode = conKey Then
                            matched = True
                            Exit For
                        End If
                    Next conCount

                    If matched = False Then
                        conKeyListCount = conKeyListCount + 1
                        ReDim Preserve conKeyList(conKeyListCount)
                        conKeyList(conKeyListCount) = JetClientFindGroupKeyID()
                    End If
                End If

            End If

            JetClientFindGroupMoveNext()
        Loop

        For ChkI2 = 1 To conKeyListCount
            ClientDelete("AL_CON", conKeyList(ChkI2))
        Next ChkI2

        If ec.Logging Then LogMessage(cProcName, "End")


        Exit Sub
L0:

        SystemWarning(cProcName, "Error=" & Err.Number & " " & Err.Description)

    End Sub


    ''' <summary>
    ''' Builds the AL_CON_SUB key for one subconnection field: product code, a bar, the id padded to
    ''' three digits, a colon and the field name, e.g. ABC, 7 and SubAlias give ABC|007:SubAlias.
    ''' </summary>
    Public Function ConnectSettingsGroupSubConnectionKey(ProductCode As String, Id As Short, Code As String) As String
        ConnectSettingsGroupSubConnectionKey = ProductCode & "|" & Format(Id, "000") & ":" & Code
    End Function

End Class

''' <summary>
''' Exposes a group/key/text store to COM callers by forwarding every call to a csEngineBase, so
''' Initialize must run before any other member. The only state kept here is for walking a group.
''' FindGroup opens the database, saves the trimmed group name and sets the end flag. MoveNext then
''' advances the engine's cursor. Group, KeyID and Data read the engine's current record, and Eof
''' reports the local flag.
''' </summary>
<System.Runtime.InteropServices.ProgId("RenverexClient_NET.csClient")> Public Class csClient
'Internal Objects
Private EngineBase As csEngineBase

#Region "Local variables"
''' <summary>
''' Set by FindGroup. MoveNext ends the walk when a record's group differs from this name, unless
''' the name is "&lt;ALL&gt;".
''' </summary>
Private ClientCurGroup As String
Private ClientEOF As Boolean
#End Region

#Region "CLASS INITIALIZATION/TERMINATE"
Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
    EngineBase = pEngineBase
End Sub
#End Region

#Region "METHODS"

Sub SetData(ByRef Group As String, ByRef KeyID As String, ByRef DataText As String)
    EngineBase.ClientSetData(Group, KeyID, DataText)
End Sub

''' <summary>
''' There is no As clause, so whatever ClientDelete returns reaches the caller as Object.
''' </summary>
Function Delete(ByRef Group As String, ByRef KeyID As String)
    Return EngineBase.ClientDelete(Group, KeyID)
End Function

Function DeleteGroup(ByRef Group As String) As Boolean
    Return EngineBase.ClientDeleteGroup(Group)
End Function

Function Find(ByRef Group As String, ByRef KeyID As String, ByRef DataText As String) As Boolean
    Find = EngineBase.ClientFind(Group, KeyID, DataText)
End Function

Function GetValue(ByRef Group As String, ByRef KeyID As String, ByRef DefaultValueIfNotFound As String) As String
    Dim TmpData As String
    TmpData = ""
    ' ClientFind fills TmpData through its ByRef argument and answers True on a miss. On a miss
    ' the caller's default is returned, so a stored empty value still differs from a missing key.
    If EngineBase.ClientFind(Group, KeyID, TmpData) Then
        GetValue = DefaultValueIfNotFound
        Exit Function
    End If
    GetValue = TmpData
End Function

Function FindGroup(ByRef Group As String) As Boolean
    EngineBase.JetEngineDatabaseOpen()
    ClientCurGroup = Trim(Group)
    ' A True result from the engine sets the end flag. Right after this call, FindGroup's return
    ' value always equals Eof.
    If (EngineBase.JetClientFindGroup(Group) = True) Then
        ClientEOF = True
        FindGroup = True
    Else
        ClientEOF = False
        FindGroup = False
    End If
End Function

Sub MoveNext()
    If ClientEOF Then Exit Sub
    EngineBase.JetClientFindGroupMoveNext()
    If EngineBase.JetClientFindGroupEof = True Then
        ClientEOF = True
    Else
        ' If FindGroup(" Fonts ") stored "Fonts" and the next record's group is "Colors", Eof
        ' turns True; under "<ALL>", only the engine's own end-of-data ends the walk.
        If ClientCurGroup <> "<ALL>" Then
            ClientEOF = EngineBase.xif(ClientCurGroup <> EngineBase.JetClientFindGroupGroup, True, False)
        End If
    End If
End Sub

Sub Window()
    EngineBase.ClientRegisterWindow()
End Sub

#End Region

#Region "PROPERTIES"

ReadOnly Property Eof() As Boolean
    Get
        Eof = ClientEOF
    End Get
End Property

ReadOnly Property Group() As String
    Get
        Return EngineBase.JetClientFindGroupGroup
    End Get
End Property

ReadOnly Property KeyID() As String
    Get
        KeyID = EngineBase.JetClientFindGroupKeyID
    End Get
End Property

ReadOnly Property Data() As String
    Get
        Data = EngineBase.JetClientFindGroupDtext
    End Get
End Property

#End Region

Public Function WindowSetup(ByRef AppPath As String, Optional ByVal LaunchConnectionWizard As Boolean = False) As Boolean
    ' The current language is saved before ClientSetupWindow and restored afterwards, so a
    ' language chosen during setup does not persist.
    Dim TempLanguage As csEngineConstants.LS_LANGUAGE = EngineBase.ec.Translation 'get current language selection
    If EngineBase.ClientSetupWindow(LaunchConnectionWizard) Then
        WindowSetup = True
    Else
        WindowSetup = False
    End If
    EngineBase.ec.Translation = TempLanguage 'restore original language
End Function

End Class

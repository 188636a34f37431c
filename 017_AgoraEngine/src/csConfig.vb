''' <summary>
''' Gives COM callers read and write access to configuration entries keyed by group, type and code,
''' through a csEngineBase supplied by Initialize. Find passes the engine's description and value
''' fields by reference, so the Description and Value properties show the last lookup's result.
''' FindGroup, Eof and Movenext walk the engine's group cursor. Every property reads shared engine
''' fields, so any csConfig built on the same engine sees the same current record.
''' </summary>
<System.Runtime.InteropServices.ProgId("RenverexConfig_NET.csConfig")> Public Class csConfig
'Internal Objects
Private EngineBase As csEngineBase


'CLASS INITIALIZATION/TERMINATE
Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
    EngineBase = pEngineBase
End Sub


'PROPERTIES
ReadOnly Property Group() As String
    Get
        Group = EngineBase._JetConfigGroup
    End Get
End Property

ReadOnly Property DataType() As String
    Get
        DataType = EngineBase._JetConfigType
    End Get
End Property

ReadOnly Property Code() As String
    Get
        Code = EngineBase._JetConfigCode
    End Get
End Property

ReadOnly Property Description() As String
    Get
        Description = EngineBase._JetConfigDescription
    End Get
End Property

ReadOnly Property Value() As String
    Get
        Value = EngineBase._JetConfigValue
    End Get
End Property

'METHODS
Function Find(ByVal Group As String, ByVal xType As String, ByVal Code As String, Optional ByRef RemoveComments As Boolean = True) As Boolean
    ' The description and value are written straight into the engine's fields rather than
    ' returned, and RemoveComments is passed on unchanged.
    Find = EngineBase.JetConfigFind(Group, xType, Code, EngineBase._JetConfigDescription, EngineBase._JetConfigValue, RemoveComments)
End Function

Function FindGroup(ByVal Group As String) As Boolean
    ' Only the group name is trimmed here; Find and SetConfig pass theirs as given.
    FindGroup = EngineBase.JetConfigGroupFind(Group.Trim)
End Function

Function SetConfig(ByVal Group As String, ByVal xType As String, ByVal Code As String, ByVal Description As String, ByVal DataText As String) As Boolean
    SetConfig = EngineBase.JetConfigSetData(Group, xType, Code, Description, DataText)
End Function

Function Eof() As Boolean
    Eof = EngineBase.JetConfigGroupEof
End Function

Sub Movenext()
    EngineBase.JetConfigGroupMoveNext()
End Sub

End Class

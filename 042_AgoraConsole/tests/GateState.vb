Imports System.Reflection

''' <summary>
''' Shared by 042's console host and its test-side launcher (no part of the program): a gateway
''' client's local session start (csSystem._SessionStart) as it stands once the engine's Start has
''' passed its development-key check, which itself stays closed: the engine's own start steps (its
''' Main, the application recorded, its SystemStart), then the session id and the Fenteno and
''' store objects that the gateway makes.
''' </summary>
Public Module GateState

    Private Const ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Private Function Member(ByVal Target As Object, ByVal Name As String) As Object
        Dim Type = Target.GetType()
        Do
            Dim Found = Type.GetField(Name, ANY)
            If Found IsNot Nothing Then Return Found.GetValue(Target)
            Type = Type.BaseType
        Loop
    End Function

    ''' <summary>Answers the engine's start; the session is recorded only where it is IS_OK.</summary>
    Public Function SessionPass(ByVal Direct As Agora.Gateway.csAgora, ByVal App As Agora.Engine.csEngineConstants.LS_APPLICATION) As Agora.Engine.csEngineConstants.LS_START
        Dim System_ = GetType(Agora.Gateway.csSystem)
        System_.GetField("_ApplicationID", ANY).SetValue(Direct.System, App)
        If Direct.LocalClient Is Nothing Then Direct.LocalClient = New Agora.Engine.csAgora
        Dim Base = Member(Direct.LocalClient.Engine, "EngineBase")
        Base.GetType().GetMethod("Main").Invoke(Base, Nothing)
        Dim Control = Member(Base, "ec")
        Control.GetType().GetField("Application").SetValue(Control, App)
        Dim Result = CType(Base.GetType().GetMethod("SystemStart").Invoke(Base, New Object() {False}), Agora.Engine.csEngineConstants.LS_START)
        If Result <> Agora.Engine.csEngineConstants.LS_START.IS_OK Then Return Result
        Dim Id = Guid.NewGuid().ToString()
        System_.GetField("_SessionID", ANY).SetValue(Direct.System, Id)
        Direct.LocalClient.Engine.System.SessionId = Id
        Dim Initialise = Sub(Target As Object) Target.GetType().GetMethod("Initialize", ANY).Invoke(Target, New Object() {Direct})
        With Direct.Fenteno
            .System = New Agora.Gateway.csAlriVikystem : Initialise(.System)
            .Product = New Agora.Gateway.csFentenoProduct : Initialise(.Product)
            .Table = New Agora.Gateway.csFentenoTable : Initialise(.Table)
            .Query = New Agora.Gateway.csFentenoQuery : Initialise(.Query)
            .Tree = New Agora.Gateway.csFentenoTree : Initialise(.Tree)
            .Category = New Agora.Gateway.csFentenoCategory : Initialise(.Category)
        End With
        With Direct.Store
            If .Client Is Nothing Then .Client = New Agora.Gateway.csStoreClient : Initialise(.Client)
            If .Config Is Nothing Then .Config = New Agora.Gateway.csStoreConfig : Initialise(.Config)
            .Server = New Agora.Gateway.csStoreServer : Initialise(.Server)
            .Server.Blob = New Agora.Gateway.csStoreServerBlob : Initialise(.Server.Blob)
        End With
        Return Result
    End Function

End Module

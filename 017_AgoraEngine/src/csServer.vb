''' <summary>
''' Registered under a COM ProgId, this class exposes a server register and a blob store by
''' forwarding each call to the csEngineBase given to Initialize, which must run before any other
''' member. Find, MoveNext and EOF all pass the same private reader _lcDR to the engine, so they
''' step through one lookup per instance. The KeyID, Data and Number properties read the engine's
''' current curServerReg record, not the reader. The blob members keep no state of their own and
''' simply pass through to the engine's blob routines.
''' </summary>
<System.Runtime.InteropServices.ProgId("RenverexServer_NET.csServer")> Public Class csServer
    Private EngineBase As csEngineBase
    ''' <summary>
    ''' Starts as Nothing and is shared by Find, MoveNext and EOF, so a second Find on the same
    ''' instance works on the cursor the first one used.
    ''' </summary>
    Private _lcDR As System.Data.IDataReader = Nothing

    Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
        ' Every other member dereferences EngineBase, so each one fails until this has run.
        EngineBase = pEngineBase
    End Sub

    Public Function Delete(ByVal KeyID As String) As Boolean
        Return EngineBase.ServerRegisterDelete(KeyID, False)
    End Function

    Public Function Find(ByVal KeyID As String) As Boolean
        Return EngineBase.ServerRegisterFind(KeyID, False, "", False, _lcDR, True)
    End Function

    Public Sub SetData(ByVal KeyID As String, ByVal n1 As Integer, ByVal d1 As String, ByVal d2 As String, ByVal d3 As String, ByVal d4 As String)
        ' The commit mode is fixed to IS_AUTO and both False flags are fixed too, so callers
        ' cannot choose them.
        EngineBase.ServerRegisterCommit(KeyID, n1, d1, d2, d3, d4, False, csEngineBase.LS_SERVER_REG_COMMIT.IS_AUTO, False)
    End Sub

    Public Sub MoveNext()
        EngineBase.ServerRegisterMoveNext(_lcDR)
    End Sub
    Public ReadOnly Property EOF() As Boolean
        Get
            Return EngineBase.ServerRegisterEof(_lcDR)
        End Get
    End Property
    Public ReadOnly Property KeyID() As String
        Get
            ' RTrim removes only trailing spaces. Leading spaces stay, and a key made only of
            ' spaces comes back as an empty string.
            Return RTrim(EngineBase.curServerReg.KeyID)
        End Get
    End Property

    Public ReadOnly Property Data1() As String
        Get
            Return RTrim(EngineBase.curServerReg.Dtext1)
        End Get
    End Property

    Public ReadOnly Property Data2() As String
        Get
            Return RTrim(EngineBase.curServerReg.Dtext2)
        End Get
    End Property

    Public ReadOnly Property Data3() As String
        Get
            Return RTrim(EngineBase.curServerReg.Dtext3)
        End Get
    End Property

    Public ReadOnly Property Data4() As String
        Get
            Return RTrim(EngineBase.curServerReg.Dtext4)
        End Get
    End Property

    Public ReadOnly Property Number() As Integer
        Get
            Return EngineBase.curServerReg.Dlong
        End Get
    End Property

    Public Function BlobDataSave(ByVal Category As Integer, ByVal Other As Integer, ByVal FileName As String, ByVal BlobID As Integer, ByVal FileNameIsStringBuffer As Boolean) As Boolean
        Return EngineBase.BlobSave(Category, Other, FileName, BlobID, FileNameIsStringBuffer)
    End Function

    Public Function BlobDataRead(ByVal Category As Integer, ByVal BlobID As Integer, ByRef Other As Integer, ByRef FileSize As Integer, ByRef FileName As String, ByRef FileIsStringBuffer As Boolean) As Boolean
        Return EngineBase.BlobRead(Category, BlobID, Other, FileSize, FileName, FileIsStringBuffer)
    End Function

    Public Function BlobDataUpdate(ByVal Category As Integer, ByVal BlobID As Integer, ByVal Other As Integer, ByVal FileName As String, ByVal FileNameIsStringBuffer As Boolean) As Boolean
        Return EngineBase.BlobUpdate(Category, BlobID, Other, FileName, FileNameIsStringBuffer)
    End Function

    Public Function BlobDataDelete(ByVal Category As Integer, ByVal BlobID As Integer) As Boolean
        Return EngineBase.BlobDelete(Category, BlobID)
    End Function

    Public Function BlobTempDir() As String
        ' The engine's flag is always False here, so this wrapper cannot request the other
        ' behaviour.
        Return EngineBase.BlobTempDirectory(False)
    End Function


End Class

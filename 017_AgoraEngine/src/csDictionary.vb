' Exposes the engine's current dictionary record and its search cursor as a COM-visible object.
' All state lives in the shared engine's curdict and its DictMain routines, so this class holds
' nothing but the engine reference, which Initialize must set first. A full scan starts with Find
' on "<ALL>" or an empty code and then steps with Eof and MoveNext. Field properties edit curdict,
' and Update and Delete act through the engine. Per-language descriptions depend on
' ItemCurrentTransNo being set before ItemDescription is used.
Imports System.Runtime.InteropServices
<ProgId("RenverexDictionary_NET.csDictionary")> Public Class csDictionary

    Private EngineBase As csEngineBase

    ''' <summary>
    ''' Creates a new instance of RenverexDictionary._Net object.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
        EngineBase = pEngineBase
    End Sub

    Public Sub Clear()
        ' Replaces the current record with the engine's curdict_Clear value and then initializes
        ' it, so the record starts out blank before a new entry is filled in.
        EngineBase.curdict = EngineBase.curdict_Clear
        EngineBase.curdict.Initialize()
    End Sub

    Public Function Find(ByRef Code As String) As Boolean
        ' Either marker starts a scan over every entry instead of a lookup of one code, so a code
        ' can never be searched for literally as "<ALL>" or as the empty string.
        If Code = "<ALL>" Or Code = "" Then
            Return EngineBase.DictMainFindALL
        End If
        Return EngineBase.DictMainFind(Code)
    End Function

    ''' <summary>
    ''' Only meaningful after Find has started a full scan.
    ''' </summary>
    Public Function Eof() As Boolean
        Return EngineBase.DictMainFindAllEof
    End Function

    Public Sub MoveNext()
        EngineBase.DictMainFindAllMoveNext()
    End Sub

    Public Function Update() As Boolean
        Return EngineBase.DictMainUpdate
    End Function

    Public Sub Delete(ByRef Code As String)
        EngineBase.DictMainDelete(Code)
    End Sub

    Public Function FindDescription(ByRef Code As String) As String
        Return EngineBase.DictItemFindSmart(Code)
    End Function

    Public Property Code() As String
        Get
            Code = EngineBase.curdict.Code
        End Get
        Set(ByVal Value As String)
            ' Leading and trailing spaces are trimmed on set, so " AB " is stored as "AB"; Comment
            ' does the same.
            EngineBase.curdict.Code = Trim(Value)
        End Set
    End Property

    Public Property Comment() As String
        Get
            Comment = EngineBase.curdict.Comment
        End Get
        Set(ByVal Value As String)
            EngineBase.curdict.Comment = Trim(Value)
        End Set
    End Property

    Public Property Locked() As Short
        Get
            Locked = EngineBase.curdict.Locked
        End Get
        Set(ByVal Value As Short)
            EngineBase.curdict.Locked = Value
        End Set
    End Property

    ReadOnly Property CreatedBy() As String
        Get
            Return EngineBase.curdict.CreatedBy
        End Get
    End Property

    ReadOnly Property UpdatedBy() As String
        Get
            Return EngineBase.curdict.UpdatedBy
        End Get
    End Property

    Public Property Created() As Date
        Get
            Created = EngineBase.curdict.Created
        End Get
        Set(ByVal Value As Date)
            EngineBase.curdict.Created = Value
        End Set
    End Property

    Public Property Updated() As Date
        Get
            Updated = EngineBase.curdict.Updated
        End Get
        Set(ByVal Value As Date)
            EngineBase.curdict.Updated = Value
        End Set
    End Property


    Public Property ItemCurrentTransNo() As csEngineConstants.LS_LANGUAGE
        Get
            ItemCurrentTransNo = EngineBase.curdict.CurrentTransNo
        End Get
        Set(ByVal Value As csEngineConstants.LS_LANGUAGE)
            EngineBase.curdict.CurrentTransNo = Value
        End Set
    End Property

    Public Property ItemDescription() As String
        Get
            ' Reads the item slot chosen by CurrentTransNo, so changing ItemCurrentTransNo first
            ' switches which language's description is read or written.
            ItemDescription = EngineBase.curdict.Item(EngineBase.curdict.CurrentTransNo).Description
        End Get
        Set(ByVal Value As String)
            EngineBase.curdict.Item(EngineBase.curdict.CurrentTransNo).Description = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True for any code; the argument is not used.
    ''' </summary>
    Public Function Window(ByRef Code As String) As Boolean
        Window = True
    End Function

    Public Function WindowInput() As String
        ' Returns the code held by the engine's PassWin rather than any value from this object.
        WindowInput = EngineBase.PassWin.DictionaryCode
    End Function


End Class

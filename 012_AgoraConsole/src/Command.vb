' Defines the abstract base for console commands: a caption and ID, icon details, grouping and
' ordering values, visibility and a free Tag, with each subclass supplying Execute and optionally
' LanguageChange. Both constructors run InitialiseNew, so every command starts visible. The text
' constructor then assigns Text through its property, which also seeds the ID when none is set
' yet. The Text getter escapes "Q&A" for menu display, and an ID taken from Text inherits that
' escaped form. Group name and both orders default to an empty name and zero.
Imports System.Drawing

Public MustInherit Class Command

    ' Fields
    Private _Text As String
    ''' <summary>
    ''' Filled from Text on the first Text assignment while it is empty or Nothing; later Text
    ''' changes leave it alone unless ID is set directly.
    ''' </summary>
    Private _Id As String
    Private _TreeNodeExtender As TreeNodeExtender
    Private _Icon As Icon
    ''' <summary>
    ''' The icon fields are only stored; this class never resolves IconName against IconHashTable or
    ''' IconManager, nor reads Icon itself.
    ''' </summary>
    Private _IconManager As Agora.Needle.IconManager
    Private _IconName As String
    Private _IconHashTable As Hashtable
    Private _Tag As Object
    ''' <summary>
    ''' Commands never given a group share the empty group name with group and command order 0.
    ''' </summary>
    Private _CommandGroupName As String = ""
    Private _CommandGroupDisplayOrder As Integer = 0
    Private _CommandDisplayOrder As Integer = 0
    Private _IsVisible As Boolean


    ' Methods
    Public MustOverride Function Execute() As Boolean

    ''' <summary>
    ''' Does nothing in the base; a subclass can override it for work needed when the language
    ''' changes.
    ''' </summary>
    Public Overridable Sub LanguageChange()

    End Sub

    Public Sub New()
        MyBase.New()

        InitialiseNew()
    End Sub

    Public Sub New(ByVal Text As String)
        MyBase.New()

        InitialiseNew()
        ' Goes through the property setter, so a command built with text also gets that text, in
        ' its escaped form, as its ID.
        Me.Text = Text
    End Sub

    ''' <summary>
    ''' Shared by both constructors, so each new command is visible until Visible is set to False.
    ''' </summary>
    Private Sub InitialiseNew()
        _IsVisible = True

    End Sub

    Public Property CommandDisplayOrder() As Integer
        Get
            Return Me._CommandDisplayOrder
        End Get
        Set(ByVal Value As Integer)
            Me._CommandDisplayOrder = Value
        End Set
    End Property

    Public Property CommandGroupDisplayOrder() As Integer
        Get
            Return Me._CommandGroupDisplayOrder
        End Get
        Set(ByVal Value As Integer)
            Me._CommandGroupDisplayOrder = Value
        End Set
    End Property

    Public Property CommandGroupName() As String
        Get
            Return Me._CommandGroupName
        End Get
        Set(ByVal Value As String)
            Me._CommandGroupName = Value
        End Set
    End Property

    Public Property Icon() As Icon
        Get
            Return Me._Icon
        End Get
        Set(ByVal Value As Icon)
            Me._Icon = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return Me._Id
        End Get
        Set(ByVal Value As String)
            Me._Id = Value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return Me._Tag
        End Get
        Set(ByVal Value As Object)
            Me._Tag = Value
        End Set
    End Property

    Public Property Text() As String
        Get

            ' 'Do Not' Translate it can be used in a Dynamic Sense, in conjunction with Translation Tables 

            If _Text IsNot Nothing AndAlso _Text.Contains("Q&A") = True Then
                _Text = _Text.Replace("Q&A", "Q&&A")
            End If

            Return Me._Text

        End Get
        Set(ByVal Value As String)

            Me._Text = Value

            ' Nothing compares equal to "" in VB, so an ID that was never set also qualifies; e.g.
            ' New("Open") gives ID "Open", and a later Text = "Reopen" keeps the ID "Open".
            If Me._Id = "" Then
                ' Reads back through the getter, so the ID gets the escaped form. A Value of
                ' Nothing leaves the ID as Nothing.
                Me._Id = Me.Text
            End If

        End Set
    End Property

    Public Property TreeNodeExtender() As TreeNodeExtender
        Get
            Return Me._TreeNodeExtender
        End Get
        Set(ByVal Value As TreeNodeExtender)
            Me._TreeNodeExtender = Value
        End Set
    End Property

    ''' <summary>
    ''' Visible
    ''' </summary>
    ''' <value>Returns or Sets Visible status</value>
    ''' <returns>Visible</returns>
    ''' <remarks>Initially True</remarks>
    Public Property Visible() As Boolean
        Get
            Return _IsVisible
        End Get
        Set(ByVal value As Boolean)

            Me._IsVisible = value

        End Set
    End Property

    Public Property IconName() As String
        Get
            Return Me._IconName
        End Get
        Set(ByVal Value As String)
            Me._IconName = Value
        End Set
    End Property

    Public Property IconHashTable() As Hashtable
        Get
            Return Me._IconHashTable
        End Get
        Set(ByVal Value As Hashtable)
            Me._IconHashTable = Value
        End Set
    End Property

    Public Property IconManager() As Agora.Needle.IconManager
        Get
            Return Me._IconManager
        End Get
        Set(ByVal Value As Agora.Needle.IconManager)
            Me._IconManager = Value
        End Set
    End Property

End Class

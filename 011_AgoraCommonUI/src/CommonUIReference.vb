''' <summary>
''' Resolves strings into named references: a provider treats a leading apostrophe as a literal and
''' hands any other string to a subclass's GetReference.
''' </summary>
Public Class CommonUIReference

    Private _name As String
    Private _value As Object

    Public Sub New(ByVal name As String)
        _name = name
        _value = Value
    End Sub

    Public Property Value() As Object
        Get
            Return _value
        End Get
        Set(ByVal value As Object)
            _value = value
        End Set
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property
End Class

Public MustInherit Class CommonUIReferenceProvider

    Public Sub New()
    End Sub

    ''' <summary>
    ''' value must not be Nothing. For example, "'abc" gives Name "'abc" and Value "abc"; "abc" goes
    ''' to GetReference.
    ''' </summary>
    Friend Function _GetReference(ByVal value As String) As CommonUIReference
        If (Not value.StartsWith("'")) Then
            Return Me.GetReference(value)
        End If
        Dim reference1 As New CommonUIReference(value)
        reference1.Value = value.Substring(1)
        Return reference1
    End Function

    Public MustOverride Function GetReference(ByVal value As String) As CommonUIReference

End Class

Friend Class DefaultReferenceProvider
    Inherits CommonUIReferenceProvider

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Only quoted literals get a reference here, since every other string resolves to Nothing.
    ''' </summary>
    Public Overrides Function GetReference(ByVal value As String) As CommonUIReference
        Return Nothing
    End Function
End Class

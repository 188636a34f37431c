''' <summary>
''' Combo box entry. Text is shown, and Value and Tag carry data. Value and Tag start as Nothing.
''' </summary>
Public Class ComboBoxItem

    Private _Text As String
    Private _Value As String
    Private _Key As String
    Private _Tag As Object

    Public Sub New(ByVal Text As String)
        _Text = Text
    End Sub

    ''' <summary>
    ''' The text to be displayed for the item.
    ''' </summary>
    Public Property Text() As String
        Get
            Return (_Text)
        End Get
        Set(ByVal Value As String)
            _Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Value of the item (used for selection)
    ''' </summary>
    Public Property Value() As String
        Get
            Return (_Value)
        End Get
        Set(ByVal Value As String)
            _Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Value of the item.  Note: not shown by the Combobox.
    ''' But the Value of the Combobox will return this including
    ''' when the combobox is set to a string value
    ''' </summary>
    Public Property Key() As String
        Get
            Return (_Value)
        End Get
        Set(ByVal Value As String)
            _Value = Value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return (_Tag)
        End Get
        Set(ByVal Value As Object)
            _Tag = Value
        End Set
    End Property

End Class

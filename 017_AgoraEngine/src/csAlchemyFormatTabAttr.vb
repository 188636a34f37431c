''' <summary>
''' Gives read-only access to the output font and colour attributes held in
''' AlchemyBase.curAlchemy.FormatTable.OutputFont. Initialize must run first to store the
''' csAlchemyBase reference; every property reads through it, so a read before Initialize meets a
''' Nothing reference and throws. No value is cached: each get reads the live shared structure, so
''' changes made elsewhere show up on the next read.
''' </summary>
Public Class csAlchemyFormatTabAttr

#Region "INITIALIZE"
    ''' <summary>
    ''' Set only by Initialize; this class keeps no copy of the format data itself.
    ''' </summary>
    Dim AlchemyBase As csAlchemyBase

    ''' <summary>
    ''' For new calls... Pass directly throuh to AlchemyBase object
    ''' Stores Pointer to the csAlchemy code
    ''' </summary>
    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        ' Only the reference is kept, so reassigning the caller's variable later does not change
        ' this field.
        AlchemyBase = pAlchemyBase
    End Sub
#End Region


#Region "OBJ:FORMAT GROUP ATTRIBUTE INFORMATION"


    Public ReadOnly Property Active() As Boolean
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.Active
        End Get
    End Property

    ''' <summary>
    ''' ForeColor is returned whether or not ForeKickin is set, so callers must test the flag before
    ''' applying the colour.
    ''' </summary>
    Public ReadOnly Property ForeKickin() As Boolean
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.ForeKickin
        End Get
    End Property

    Public ReadOnly Property ForeColor() As Int32
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.ForeColor
        End Get
    End Property

    ''' <summary>
    ''' BackColor is likewise returned without checking BackKickin.
    ''' </summary>
    Public ReadOnly Property BackKickin() As Boolean
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.BackKickin
        End Get
    End Property

    Public ReadOnly Property BackColor() As Int32
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.BackColor
        End Get
    End Property

    ''' <summary>
    ''' The font name, size and style properties below are returned without checking FontKickin.
    ''' </summary>
    Public ReadOnly Property FontKickin() As Boolean
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.FontKickin
        End Get
    End Property

    Public ReadOnly Property fontName() As String
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.fontName
        End Get
    End Property

    Public ReadOnly Property FontSize() As Single
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.FontSize
        End Get
    End Property

    Public ReadOnly Property FontItalic() As Boolean
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.FontItalic
        End Get
    End Property

    Public ReadOnly Property FontBold() As Boolean
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.FontBold
        End Get
    End Property

    Public ReadOnly Property FontStrikethru() As Boolean
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.FontStrikethru
        End Get
    End Property

    Public ReadOnly Property FontUnderLine() As Boolean
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.FontUnderLine
        End Get
    End Property

    Public ReadOnly Property EntireRow() As Boolean
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.EntireRow
        End Get
    End Property


    Public ReadOnly Property HideShow() As LS_FORMAT_HIDE_SHOW
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.HideShow
        End Get
    End Property

    Public ReadOnly Property Comments() As String
        Get
            Return AlchemyBase.curAlchemy.FormatTable.OutputFont.Comments
        End Get
    End Property

#End Region
End Class

''' <summary>
''' Walks the rows of curAlchemy.Display in the shared csAlchemyBase as a forward-only cursor that
''' selects rows by level. Find records the level and whether lower level numbers also match, then
''' FindMoveNext scans for the first matching row. MoveNext repeats the scan from the next row, and
''' Eof reports whether the last scan ran off the end. The properties read the row at mCurrent,
''' several resolving its table and field numbers against mdAlchemyThreadShared.curAlchemyDef for
''' the base's current product. Initialize must run before any of this.
''' </summary>
Public Class csAlchemyTree
    Private AlchemyBase As csAlchemyBase

    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        Me.AlchemyBase = pAlchemyBase
    End Sub

    ''' <summary>
    ''' mCurrent is the row every property getter reads. When a search finds nothing, it keeps the
    ''' index that search started from.
    ''' </summary>
    Private mCurrent As Integer 'current index of row in collection
    Private mFindLevel As Integer 'level to find
    Private mFindUpToThisLevel As Boolean 'include lower levels
    Private mEof As Boolean 'Pointer indicated End of file
    ''' <summary>
    ''' Restarts the scan from row 1 each time it is called. Level and UpToThisLevel are only read,
    ''' even though they are passed ByRef.
    ''' </summary>
    Public Sub Find(ByRef Level As Short, ByRef UpToThisLevel As Boolean)
        mCurrent = 1 ' starting index of row in collection - one only as table at row 0
        mFindLevel = Level
        mFindUpToThisLevel = UpToThisLevel

        Me.FindMoveNext()

    End Sub

    Public Function Eof() As Boolean
        Return mEof

    End Function

    ''' <summary>
    ''' Steps past the current match before searching, so a row is never returned twice in one pass.
    ''' </summary>
    Public Sub MoveNext()
        mCurrent = mCurrent + 1
        Me.FindMoveNext()

    End Sub

    Public ReadOnly Property DisplayIndex() As Integer
        Get
            Return mCurrent

        End Get
    End Property

    Public ReadOnly Property CodePath() As String
        Get
            With AlchemyBase
                Return .curAlchemy.Display.Item(mCurrent).CodePath
            End With

        End Get
    End Property

    Public ReadOnly Property Level() As Short
        Get
            With AlchemyBase
                Return .curAlchemy.Display.Item(mCurrent).Level
            End With

        End Get
    End Property

    Public ReadOnly Property IsHeader() As Boolean
        Get
            With AlchemyBase
                ' Looks up the field definition for the product current at call time, using the
                ' current row's table and field numbers; true when its SQLType is IS_JOIN (99).
                Return mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).Table(.curAlchemy.Display.Item(mCurrent).TableNo).Item(.curAlchemy.Display.Item(mCurrent).FieldNo).SQLType = LE_ALCHEMY_SQLTYPE.IS_JOIN
            End With
        End Get
    End Property

    Public ReadOnly Property VariableType() As Short
        Get
            With AlchemyBase
                Return mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).Table(.curAlchemy.Display.Item(mCurrent).TableNo).Item(.curAlchemy.Display.Item(mCurrent).FieldNo).DataType
            End With

        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            With AlchemyBase
                Return AlchemyBase.AlchemyFieldDescription(.curAlchemy.Display.Item(mCurrent).TableNo, .curAlchemy.Display.Item(mCurrent).FieldNo)
            End With
        End Get
    End Property

    Public ReadOnly Property DescriptionWithPath() As String
        Get
            With AlchemyBase
                Return AlchemyBase.AlchemyFieldDescriptionWithPath(.curAlchemy.Display.Item(mCurrent).CodePath, "")
            End With
        End Get
    End Property

    ''' <summary>
    ''' Describes the row's table, not its field, so rows that share a TableNo return the same text.
    ''' </summary>
    Public ReadOnly Property TableDescription() As String
        Get
            Dim sTableDescr As String

            With AlchemyBase
                sTableDescr = mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).Table(.curAlchemy.Display.Item(mCurrent).TableNo).Description
            End With

            Return sTableDescr

        End Get
    End Property

    ''' <summary>
    ''' Linear scan from mCurrent to DisplayCount inclusive. For example, with row levels 1,2,3,2,
    ''' Find(2, False) stops at row 2, MoveNext moves to row 4, and the next MoveNext sets Eof.
    ''' Find(2, True) visits rows 1, 2 and 4.
    ''' </summary>
    Private Sub FindMoveNext()
        Dim i As Integer

        mEof = False

        If mFindUpToThisLevel Then
            'Find any level <= Level up to this one.
            For i = mCurrent To AlchemyBase.curAlchemy.Display.DisplayCount
                If AlchemyBase.curAlchemy.Display.Item(i).Level <= mFindLevel Then
                    mCurrent = i
                    Exit Sub
                End If
            Next i

        Else
            'Only find this level
            For i = mCurrent To AlchemyBase.curAlchemy.Display.DisplayCount
                If AlchemyBase.curAlchemy.Display.Item(i).Level = mFindLevel Then
                    mCurrent = i
                    Exit Sub
                End If
            Next i
        End If

        mEof = True
    End Sub

    Public Sub Delete()

    End Sub

End Class

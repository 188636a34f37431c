' Represents one node of a filter expression tree. Style.Value decides whether the node is a
' single filter (ExpressionFilter) or a logical combination of two child expressions
' (ExpressionLogical). Nearly every member switches on Style.Value and delegates to the active
' sub-object. Both sub-objects are created in the constructor, and Clone, Equals, Persist and
' Restore handle both of them whatever the style. Insert, delete and rotate edits build candidate
' trees through the Left/Right methods. They pass those candidates to a
' FilterExpressionTransformLookup dialog and return the dialog's Result. The rotate preview
' methods write bracketed text into a temporary RichTextBox and return its RTF.
Option Infer On
Option Strict On
Option Explicit On

Imports System.Linq
Imports System.Collections.Generic
Imports System.Xml

''' <summary>
''' ICloneable is implemented as a deep copy of the two sub-expressions, so an edit dialog can work
''' on a copy without touching the tree it came from.
''' </summary>
Public Class FilterExpression
    Implements ICloneable

    ''' <summary>
    ''' Index into SytarelMain.ConnectionData. The constructor passes it to both sub-expressions, so
    ''' parent and children resolve the same connection.
    ''' </summary>
    Private _ConnectionIndex As Integer
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' The connection is looked up by index on every access, so it reflects whatever
            ' SytarelMain.ConnectionData holds at that index at the time of the call.
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Private _VbmUser As VbmUser

    ''' <summary>
    ''' Selects which of ExpressionFilter or ExpressionLogical is active. The inactive one is kept
    ''' and still persisted, cloned and compared.
    ''' </summary>
    Public Style As FilterExpressionStyle
    ''' <summary>
    ''' Used when Style.Value is Filter.
    ''' </summary>
    Public ExpressionFilter As FilterExpressionFilter
    ''' <summary>
    ''' Used when Style.Value is Logical. It holds ExpressionLeft, Operator and ExpressionRight,
    ''' which are themselves FilterExpression nodes.
    ''' </summary>
    Public ExpressionLogical As FilterExpressionLogical

    'Last values from global filter
    Public LastVbmUser As VbmUser

#Region "Constructors"
    ''' <summary>
    ''' Both sub-objects are built up front, so neither is Nothing whatever the initial style, and
    ''' Style can later be switched without creating them.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer, ByVal Style As FilterExpressionStyleValue)
        _ConnectionIndex = ConnectionIndex

        Me.Style = New FilterExpressionStyle()
        Me.Style.Value = Style
        Me.ExpressionFilter = New FilterExpressionFilter(_ConnectionIndex)
        Me.ExpressionLogical = New FilterExpressionLogical(_ConnectionIndex)
    End Sub
#End Region

#Region "Display Text"
    ''' <summary>
    ''' Returns the plain text of the active sub-expression.
    ''' </summary>
    Public Function DisplayText() As String
        Dim DispText As String
        ' This function will return the expression as a string 

        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Return Me.ExpressionFilter.DisplayText

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.DisplayText

        End Select
        ' Reached only when Style.Value matches neither case; the caller then gets an empty string
        ' rather than Nothing.
        DispText = ""

        Return DispText
    End Function

    ''' <summary>
    ''' Same dispatch as DisplayText, passing ColourOverride through so the active sub-expression
    ''' can colour its braces, sides and operator.
    ''' </summary>
    Public Function DisplayTextRtf(ByVal ColourOverride As FilterExpressionColours) As String
        Dim DispTextRtf As String

        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Return Me.ExpressionFilter.DisplayTextRtf(ColourOverride)

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.DisplayTextRtf(ColourOverride)

        End Select
        DispTextRtf = ""

        Return DispTextRtf
    End Function

    ''' <summary>
    ''' Renders this logical node two levels deep with explicit brackets, matching the layout of the
    ''' rotate previews so the dialog can show before and after side by side. Brackets are appended
    ''' in OrangeRed and operands and operators in black. Grandchildren are shown only through their
    ''' ExpressionFilter text. With left A, and right made of B op2 C, the output is "( A op ( B op2
    ''' C ) )".
    ''' </summary>
    Public Function DisplayTextRtfRotateCurrent() As String
        Dim DispRtf As New RichTextBox

        ' Left Filter - Left of operator bracketed
        Select Case Me.ExpressionLogical.ExpressionLeft.Style.Value
            Case FilterExpressionStyleValue.Filter
                ' Left side is a single filter. This branch reads the right side as a logical
                ' node, which is the shape IsRotateLeftAllowed requires.
                Connection.Filter.AppendText(DispRtf, "( ", System.Drawing.Color.OrangeRed, True)

                Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                      Me.ExpressionLogical.Operator.DisplayText & " ", _
                                                      System.Drawing.Color.Black, False)

                Connection.Filter.AppendText(DispRtf, "( ", System.Drawing.Color.OrangeRed, True)

                Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                      Me.ExpressionLogical.ExpressionRight.ExpressionLogical.Operator.DisplayText & " " & _
                                                      Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                      System.Drawing.Color.Black, False)

                Connection.Filter.AppendText(DispRtf, ") )", System.Drawing.Color.OrangeRed, True)

            ' Left side is logical. The right side decides whether it is printed as one filter or
            ' as its own bracketed pair.
            Case FilterExpressionStyleValue.Logical
                Select Case Me.ExpressionLogical.ExpressionRight.Style.Value
                    Case FilterExpressionStyleValue.Filter
                        ' Shape ((A1 opL A2) op C) prints "( ( A1 opL A2 ) op C )".
                        Connection.Filter.AppendText(DispRtf, "( ( ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.Operator.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, ") ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.Operator.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, ")", System.Drawing.Color.OrangeRed, True)

                    Case FilterExpressionStyleValue.Logical
                        ' Both sides logical. ((A1 opL A2) op (B1 opR B2)) prints "( ( A1 opL A2 )
                        ' op ( B1 opR B2 ) )".
                        Connection.Filter.AppendText(DispRtf, "( ( ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.Operator.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, ") ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.Operator.DisplayText & " ", System.Drawing.Color.Black, False)


                        Connection.Filter.AppendText(DispRtf, "( ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionRight.ExpressionLogical.Operator.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, ") )", System.Drawing.Color.OrangeRed, True)
                End Select

        End Select

        ' The RTF is read before the control is disposed, because it cannot be read afterwards.
        Dim Rtf As String = DispRtf.Rtf
        DispRtf.Dispose()
        Return Rtf
    End Function

    ''' <summary>
    ''' Renders the result of a left rotation without changing the tree: A op (B op2 C) is shown as
    ''' "( ( A op B ) op2 C )". The right child must be logical for any text to be produced.
    ''' </summary>
    Public Function DisplayTextRtfRotateLeft() As String
        Dim DispRtf As New RichTextBox

        Select Case Me.ExpressionLogical.ExpressionLeft.Style.Value
            Case FilterExpressionStyleValue.Filter
                Connection.Filter.AppendText(DispRtf, "( ( ", System.Drawing.Color.OrangeRed, True)

                Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                      Me.ExpressionLogical.Operator.DisplayText & " ", _
                                                      System.Drawing.Color.Black, False)

                Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " ", _
                                                      System.Drawing.Color.Black, False)

                Connection.Filter.AppendText(DispRtf, ") ", System.Drawing.Color.OrangeRed, True)

                Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionRight.ExpressionLogical.Operator.DisplayText & " " & _
                                                      Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                      System.Drawing.Color.Black, False)

                Connection.Filter.AppendText(DispRtf, ")", System.Drawing.Color.OrangeRed, True)

            Case FilterExpressionStyleValue.Logical
                Select Case Me.ExpressionLogical.ExpressionRight.Style.Value
                    ' A logical left with a filter right cannot rotate left, so the box stays
                    ' empty and the RTF of an empty control is returned.
                    Case FilterExpressionStyleValue.Filter
                        ' Ignore
                        Exit Select
                    Case FilterExpressionStyleValue.Logical
                        ' Both sides logical. ((A1 opL A2) op (B1 opR B2)) is shown as "( ( ( A1
                        ' opL A2 ) op B1 ) opR B2 )", moving B1 under the current operator.
                        Connection.Filter.AppendText(DispRtf, "( ( ( ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.Operator.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, ") ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.Operator.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, ") ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionRight.ExpressionLogical.Operator.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, ")", System.Drawing.Color.OrangeRed, True)
                End Select
        End Select

        Dim Rtf As String = DispRtf.Rtf
        DispRtf.Dispose()
        Return Rtf
    End Function

    ''' <summary>
    ''' Renders the result of a right rotation, the mirror of DisplayTextRtfRotateLeft. (A1 opL A2)
    ''' op C is shown as "( A1 opL ( A2 op C ) )". A filter on the left produces an empty document.
    ''' </summary>
    Public Function DisplayTextRtfRotateRight() As String
        Dim DispRtf As New RichTextBox

        Select Case Me.ExpressionLogical.ExpressionLeft.Style.Value
            Case FilterExpressionStyleValue.Filter
                ' Ignore
                Exit Select
            Case FilterExpressionStyleValue.Logical
                Select Case Me.ExpressionLogical.ExpressionRight.Style.Value
                    Case FilterExpressionStyleValue.Filter
                        ' Left logical, right filter. A2 moves down beside C under the current
                        ' operator.
                        Connection.Filter.AppendText(DispRtf, "( ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.Operator.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, "( ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " " & _
                                                              Me.ExpressionLogical.Operator.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, ") )", System.Drawing.Color.OrangeRed, True)

                    Case FilterExpressionStyleValue.Logical
                        ' Both sides logical. ((A1 opL A2) op (B1 opR B2)) is shown as "( A1 opL (
                        ' A2 op ( B1 opR B2 ) ) )".
                        Connection.Filter.AppendText(DispRtf, "( ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.Operator.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)


                        Connection.Filter.AppendText(DispRtf, "( ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionLeft.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " " & _
                                                              Me.ExpressionLogical.Operator.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, "( ", System.Drawing.Color.OrangeRed, True)

                        Connection.Filter.AppendText(DispRtf, Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionLeft.ExpressionFilter.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionRight.ExpressionLogical.Operator.DisplayText & " " & _
                                                              Me.ExpressionLogical.ExpressionRight.ExpressionLogical.ExpressionRight.ExpressionFilter.DisplayText & " ", _
                                                              System.Drawing.Color.Black, False)

                        Connection.Filter.AppendText(DispRtf, ") ) )", System.Drawing.Color.OrangeRed, True)
                End Select
        End Select

        Dim Rtf As String = DispRtf.Rtf
        DispRtf.Dispose()
        Return Rtf
    End Function
#End Region

#Region "Shifts etc"
    ''' <summary>
    ''' MemberwiseClone copies the fields shallowly, including _ConnectionIndex, Style and
    ''' LastVbmUser. The two sub-expressions are then replaced by their own clones, so structural
    ''' edits on the copy do not reach this instance.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Cloned As FilterExpression

        Cloned = DirectCast(MyBase.MemberwiseClone(), FilterExpression)
        Cloned.ExpressionLogical = DirectCast(Me.ExpressionLogical.Clone(), FilterExpressionLogical)
        Cloned.ExpressionFilter = DirectCast(Me.ExpressionFilter.Clone(), FilterExpressionFilter)

        Return Cloned
    End Function
#End Region

#Region "Evaluate Grid"
    ''' <summary>
    ''' Delegates to the active sub-expression. The FilteredGuids lists are passed ByRef so the
    ''' sub-expression can fill or replace the caller's lists. If neither style matches, the
    ''' function ends without a Return and yields False.
    ''' </summary>
    Public Function Evaluate(ByVal ResultFile As SortedList(Of String, VbmBudgetFileItem), ByVal ResultGroup As SortedList(Of String, VbmBudgetGroupItem), ByVal ResultBudget As SortedList(Of String, VbmBudgetItem), ByRef FilteredGuidsFile As SortedList(Of String, Boolean), ByRef FilteredGuidsGroup As SortedList(Of String, Boolean), ByRef FilteredGuidsBudget As SortedList(Of String, Boolean)) As Boolean
        ' Evaluate expression against the grid.

        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Return Me.ExpressionFilter.Evaluate(ResultFile, ResultGroup, ResultBudget, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget)

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.Evaluate(ResultFile, ResultGroup, ResultBudget, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget)

        End Select
    End Function
#End Region

#Region "Checks / Changes"
    ''' <summary>
    ''' The active sub-expression applies the global filter first. Only then is its LastVbmUser
    ''' copied up, so the value read is the one set by that call.
    ''' </summary>
    Public Sub ApplyGlobalFilterProperties()

        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Me.ExpressionFilter.ApplyGlobalFilterProperties()
                Me.LastVbmUser = Me.ExpressionFilter.LastVbmUser

            Case FilterExpressionStyleValue.Logical
                Me.ExpressionLogical.ApplyGlobalFilterProperties()
                Me.LastVbmUser = Me.ExpressionLogical.LastVbmUser
        End Select
    End Sub

    ''' <summary>
    ''' Delegates to the active sub-expression and returns its answer. It falls through to False if
    ''' neither style matches.
    ''' </summary>
    Public Function PromptForValues() As Boolean
        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Return Me.ExpressionFilter.PromptForValues()

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.PromptForValues()

        End Select

    End Function

    ''' <summary>
    ''' Overloads rather than overrides Object.Equals, so it is used only when both operands are
    ''' typed as FilterExpression. o must not be Nothing. Both sub-expressions are compared even
    ''' when inactive, so two nodes that display the same can still be unequal.
    ''' </summary>
    Public Function Equals(ByVal o As FilterExpression) As Boolean
        If Not (Me.Style.Value = o.Style.Value) Then Return False
        If Not (Me.ExpressionFilter.Equals(o.ExpressionFilter)) Then Return False
        If Not (Me.ExpressionLogical.Equals(o.ExpressionLogical)) Then Return False

        Return True
    End Function
#End Region

#Region "Swap"
    ''' <summary>
    ''' Mirrors Swap, which throws for Filter-style nodes.
    ''' </summary>
    Public ReadOnly Property IsSwapAllowed() As Boolean
        Get
            Return (Me.Style.Value = FilterExpressionStyleValue.Logical)
        End Get
    End Property

    ''' <summary>
    ''' Changes this node in place by exchanging the logical node's sides; no new tree is returned.
    ''' </summary>
    Public Sub Swap()
        ' Only works for a logical its sides
        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Throw New NotSupportedException("Cannot Swap using a Filter Style Expression")

            Case FilterExpressionStyleValue.Logical
                Me.ExpressionLogical.Swap()
        End Select
    End Sub
#End Region

#Region "Insert"
    ''' <summary>
    ''' Both styles implement InsertLeft and InsertRight, so insertion is offered for every node.
    ''' </summary>
    Public ReadOnly Property IsInsertAllowed() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Both insert candidates are computed before the dialog opens, because InsertLeft and
    ''' InsertRight are called as arguments. All brace colours are blue. The left candidate is gray
    ''' except its right expression, and the right candidate is gray except its left expression,
    ''' both in blue. The object initialiser runs after the one-colour constructor, so it overrides
    ''' just that field.
    ''' </summary>
    Public Function LookupInsert() As FilterExpression
        Dim TransformLookup As FilterExpressionTransformLookup
        Dim ColoursBrace As New FilterExpressionColours(Color.Blue)
        Dim ColoursLeftExpression As New FilterExpressionColours(Color.Gray) With {.RightExpression = Color.Blue}
        Dim ColoursRightExpression As New FilterExpressionColours(Color.Gray) With {.LeftExpression = Color.Blue}

        TransformLookup = New FilterExpressionTransformLookup(Connection.ConnectionIndex, Me, InsertLeft, InsertRight, SytarelMain.oAgora.Translate("@INSERT_LEFT"), SytarelMain.oAgora.Translate("@INSERT_RIGHT"), SytarelMain.oAgora.Translate("@INSERT"), ColoursBrace, ColoursLeftExpression, ColoursRightExpression, False)

        ' Modal. Result is read only after the dialog closes and must be taken before Dispose.
        TransformLookup.ShowDialog()


        Dim InsertResult As FilterExpression = TransformLookup.Result
        ' Unlike LookupDelete and LookupRotate, the result is returned without calling
        ' InitialiseExpressions.
        TransformLookup.Dispose()
        Return InsertResult

    End Function

    ''' <summary>
    ''' Passes Me so the active sub-expression can build a new tree around this node. Returns
    ''' Nothing only if Style.Value matches neither case.
    ''' </summary>
    Public Function InsertLeft() As FilterExpression
        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Return Me.ExpressionFilter.InsertLeft(Me)

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.InsertLeft(Me)
        End Select

        Return Nothing
    End Function

    Public Function InsertRight() As FilterExpression
        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Return Me.ExpressionFilter.InsertRight(Me)

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.InsertRight(Me)
        End Select

        Return Nothing
    End Function
#End Region

#Region "Delete"
    ''' <summary>
    ''' Deleting keeps one side of a logical node, so a single filter has nothing to delete.
    ''' </summary>
    Public ReadOnly Property IsDeleteAllowed() As Boolean
        Get
            Return (Me.Style.Value = FilterExpressionStyleValue.Logical)
        End Get
    End Property

    ''' <summary>
    ''' The left candidate is drawn in green and the right in blue; braces use the default colour
    ''' set.
    ''' </summary>
    Public Function LookupDelete() As FilterExpression
        Dim TransformLookup As FilterExpressionTransformLookup
        Dim ColoursBrace As New FilterExpressionColours()
        Dim ColoursLeftExpression As New FilterExpressionColours(Color.Green)
        Dim ColoursRightExpression As New FilterExpressionColours(Color.Blue)


        TransformLookup = New FilterExpressionTransformLookup(Connection.ConnectionIndex, Me, DeleteLeft, DeleteRight, SytarelMain.oAgora.Translate("@DELETE_LEFT"), SytarelMain.oAgora.Translate("@DELETE_RIGHT"), SytarelMain.oAgora.Translate("@DELETE"), ColoursBrace, ColoursLeftExpression, ColoursRightExpression, False)

        TransformLookup.ShowDialog()

        Dim ReturnExpression As FilterExpression = TransformLookup.Result
        TransformLookup.Dispose()
        ' ExpressionLogical is reinitialised on whichever candidate was chosen. This needs the
        ' dialog to leave a non-Nothing Result.
        ReturnExpression.ExpressionLogical.InitialiseExpressions()

        Return ReturnExpression

    End Function

    ''' <summary>
    ''' Throws for a filter node, matching IsDeleteAllowed. A logical node delegates with Me as the
    ''' node being replaced.
    ''' </summary>
    Public Function DeleteLeft() As FilterExpression
        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Throw New NotSupportedException("Cannot Delete from a Filter Style Expression")

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.DeleteLeft(Me)
        End Select

        Return Nothing
    End Function

    Public Function DeleteRight() As FilterExpression
        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Throw New NotSupportedException("Cannot Delete from a Filter Style Expression")

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.DeleteRight(Me)
        End Select

        Return Nothing
    End Function
#End Region

#Region "Rotate"
    ''' <summary>
    ''' Or evaluates both properties, so both are read even when the first is True.
    ''' </summary>
    Public ReadOnly Property IsRotateAllowed() As Boolean
        Get
            Return (Me.IsRotateLeftAllowed Or Me.IsRotateRightAllowed)
        End Get
    End Property

    ''' <summary>
    ''' Rotating left needs the shape A op (B op2 C). And does not short-circuit, so
    ''' ExpressionLogical.ExpressionRight is dereferenced even for Filter-style nodes.
    ''' </summary>
    Public ReadOnly Property IsRotateLeftAllowed() As Boolean
        Get
            Return (Me.Style.Value = FilterExpressionStyleValue.Logical And Me.ExpressionLogical.ExpressionRight.Style.Value = FilterExpressionStyleValue.Logical)
        End Get
    End Property

    ''' <summary>
    ''' Rotating right needs the shape (A op B) op2 C. The same non-short-circuit And applies to
    ''' ExpressionLeft.
    ''' </summary>
    Public ReadOnly Property IsRotateRightAllowed() As Boolean
        Get
            Return (Me.Style.Value = FilterExpressionStyleValue.Logical And Me.ExpressionLogical.ExpressionLeft.Style.Value = FilterExpressionStyleValue.Logical)
        End Get
    End Property

    ''' <summary>
    ''' Each candidate is computed only when its rotation is allowed; otherwise Nothing goes to the
    ''' dialog for that side. Default colour sets are used, and unlike insert and delete the final
    ''' constructor argument is True.
    ''' </summary>
    Public Function LookupRotate() As FilterExpression
        Dim TransformLookup As FilterExpressionTransformLookup
        Dim RotateLeft As FilterExpression = Nothing
        Dim RotateRight As FilterExpression = Nothing

        If Me.IsRotateLeftAllowed Then
            RotateLeft = Me.RotateLeft()
        End If

        If Me.IsRotateRightAllowed Then
            RotateRight = Me.RotateRight()
        End If

        Dim ColoursBrace As New FilterExpressionColours()
        Dim ColoursLeftExpression As New FilterExpressionColours()
        Dim ColoursRightExpression As New FilterExpressionColours()


        TransformLookup = New FilterExpressionTransformLookup(Connection.ConnectionIndex, Me, RotateLeft, RotateRight, SytarelMain.oAgora.Translate("@ROTATE_LEFT"), SytarelMain.oAgora.Translate("@ROTATE_RIGHT"), SytarelMain.oAgora.Translate("@ROTATE"), ColoursBrace, ColoursLeftExpression, ColoursRightExpression, True)
        TransformLookup.ShowDialog()

        Dim ReturnExpression As FilterExpression

        ReturnExpression = TransformLookup.Result
        TransformLookup.Dispose()
        ' As in LookupDelete, the chosen result's ExpressionLogical is reinitialised before it is
        ' returned.
        ReturnExpression.ExpressionLogical.InitialiseExpressions()

        Return ReturnExpression
    End Function

    ''' <summary>
    ''' Throws for filter nodes. Callers should check IsRotateLeftAllowed first, as LookupRotate
    ''' does.
    ''' </summary>
    Public Function RotateLeft() As FilterExpression
        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Throw New NotSupportedException("Cannot Rotate a Filter Style Expression")

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.RotateLeft(Me)
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Throws for filter nodes. Callers should check IsRotateRightAllowed first.
    ''' </summary>
    Public Function RotateRight() As FilterExpression
        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Throw New NotSupportedException("Cannot Rotate a Filter Style Expression")

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.RotateRight(Me)
        End Select

        Return Nothing
    End Function
#End Region

#Region "Persist"
    ''' <summary>
    ''' Writes one element containing Style, then the filter part, then the logical part. Restore
    ''' reads them in exactly this order, so the two must change together. For example, a style
    ''' whose integer value is 1 is written as &lt;Style&gt;1&lt;/Style&gt;.
    ''' </summary>
    Public Sub Persist(ByVal Writer As XmlTextWriter, Optional ByVal ElementNameOverride As String = "")
        ' An empty override means the default "Expression" element name. Restore also recognises
        ' "ExpressionLeft" and "ExpressionRight".
        If ElementNameOverride = "" Then
            Writer.WriteStartElement("Expression")
        Else
            Writer.WriteStartElement(ElementNameOverride)
        End If

        Writer.WriteElementString("Style", CInt(Me.Style.Value).ToString)

        Me.ExpressionFilter.Persist(Writer)
        Me.ExpressionLogical.Persist(Writer)

        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads forward, skipping nodes until the first element named Expression, ExpressionLeft or
    ''' ExpressionRight, and restores only that element. BackupVersion is handed to both
    ''' sub-expressions so they can read older layouts.
    ''' </summary>
    Public Sub Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer)
        Dim RestoreVersion As Integer = -1

        Do While Reader.Read
            If Reader.NodeType = XmlNodeType.Element Then
                Select Case Reader.Name
                    Case "Expression", "ExpressionLeft", "ExpressionRight"
                        ' Moves from the wrapper's start tag to the Style element that Persist
                        ' writes first.
                        Reader.Read()

                        ' The text written by Persist as CInt is converted back to the enum, so
                        ' "1" restores the member with value 1.
                        Me.Style.Value = CType(Reader.ReadElementString("Style"), FilterExpressionStyleValue)

                        Me.ExpressionFilter.Restore(Reader, BackupVersion)
                        Me.ExpressionLogical.Restore(Reader, BackupVersion)
                        ' Consumes the wrapper's end tag, leaving the reader just after this
                        ' expression so the caller can go on with the next sibling.
                        Reader.ReadEndElement()

                        ' Stops after one match. Nested expressions are restored by the
                        ' sub-expressions' own Restore calls, not by this loop.
                        Exit Do
                End Select
            End If
        Loop

    End Sub
#End Region

    ''' <summary>
    ''' Delegates to the active sub-expression and yields False if neither style matches.
    ''' </summary>
    Public Function IsAllowed() As Boolean
        Select Case Me.Style.Value
            Case FilterExpressionStyleValue.Filter
                Return Me.ExpressionFilter.IsAllowed()

            Case FilterExpressionStyleValue.Logical
                Return Me.ExpressionLogical.IsAllowed()

        End Select
    End Function


End Class

''' <summary>
''' Colour set for the four parts of a rendered expression. The defaults are black braces, a blue
''' left side, an OrangeRed operator and a green right side.
''' </summary>
Public Class FilterExpressionColours
    Public Brace As Color = Color.Black
    Public LeftExpression As Color = Color.Blue
    Public [Operator] As Color = Color.OrangeRed
    Public RightExpression As Color = Color.Green

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Gives every part one colour. Callers can then override single fields with an object
    ''' initialiser, as LookupInsert does.
    ''' </summary>
    Public Sub New(ByVal ApplyAllColour As Color)
        Me.ApplyAll(ApplyAllColour)
    End Sub

    Public Sub ApplyAll(ByVal Colour As Color)
        Me.Brace = Colour
        Me.LeftExpression = Colour
        Me.[Operator] = Colour
        Me.RightExpression = Colour

    End Sub
End Class

''' <summary>
''' Pairs a filter style with an untyped value. AdditionalValue is stored on the style object, not
''' on this class.
''' </summary>
Public Class FilterProperty
    Public Style As FilterExpressionFilterStyle
    Public Value As Object

    ''' <summary>
    ''' AdditionalValue defaults to an empty string when it is not supplied.
    ''' </summary>
    Public Sub New(ByVal Style As FilterExpressionFilterStyleValue, ByVal Value As Object, Optional ByVal AdditionalValue As String = "")
        Me.Style = New FilterExpressionFilterStyle()
        Me.Style.Value = Style
        Me.Style.AdditionalValue = AdditionalValue

        Me.Value = Value

    End Sub

End Class

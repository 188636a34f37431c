' Joins two filter expressions with And or Or as one node of a filter tree, and provides the
' operations that evaluate, display, copy, compare, reshape and save that node. Evaluation gives
' each side its own copy of the caller's three GUID-to-flag maps, then Resolve merges the two
' sides key by key back into the caller's maps. The insert, delete and rotate methods do not
' change this node; they return a new expression that the caller puts in its place. Children start
' as Nothing after construction, so InitialiseExpressions or Restore must supply them before most
' other members are used.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Runtime.CompilerServices

Public Class FilterExpressionLogical
    Implements System.ICloneable

    ''' <summary>
    ''' Index into SytarelMain.ConnectionData; it is handed to every child expression this node
    ''' creates, so the whole tree resolves to the same connection.
    ''' </summary>
    Private _ConnectionIndex As Integer
    Public ExpressionLeft As FilterExpression
    Public [Operator] As FilterExpressionLogicalOperator
    Public ExpressionRight As FilterExpression
    ''' <summary>
    ''' Set by ApplyGlobalFilterProperties from whichever child reports a user; Clone copies the
    ''' reference rather than the user object.
    ''' </summary>
    Public LastVbmUser As VbmUser

    ''' <summary>
    ''' The operator starts as And, so nodes built by InsertLeft, InsertRight and the rotations
    ''' default to And unless changed.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        _ConnectionIndex = ConnectionIndex
        [Operator] = New FilterExpressionLogicalOperator
        [Operator].Value = FilterExpressionLogicalOperatorValue.And
    End Sub

    ''' <summary>
    ''' The connection is looked up again on each access, so this node keeps no reference of its own
    ''' to it.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Connection = SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    ''' <summary>
    ''' Fills only missing sides with empty filter-style expressions and leaves existing children
    ''' untouched, so calling it twice is harmless.
    ''' </summary>
    Public Sub InitialiseExpressions()
        If ExpressionLeft Is Nothing Then ExpressionLeft = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Filter)
        If ExpressionRight Is Nothing Then ExpressionRight = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Filter)
    End Sub

    ''' <summary>
    ''' Produces a parenthesised infix string by recursing into both children, for example "(A And
    ''' B)" with the operator's translated text; nested logical children add their own parentheses.
    ''' </summary>
    Public Function DisplayText() As String
        Return "(" & ExpressionLeft.DisplayText & " " & [Operator].DisplayText & " " & ExpressionRight.DisplayText & ")"
    End Function

    ''' <summary>
    ''' A temporary RichTextBox, disposed by the Using block, gathers coloured runs through the
    ''' connection's filter AppendText, and its RTF is returned. Line breaks follow the left text
    ''' and the operator, and the final flag is True only for braces and the operator. Children are
    ''' added as plain DisplayText, so a nested node is not coloured piece by piece.
    ''' </summary>
    Public Function DisplayTextRtf(ByVal Colours As FilterExpressionColours) As String
        Using Rich As New RichTextBox
            Connection.Filter.AppendText(Rich, "(", Colours.Brace, True)
            Connection.Filter.AppendText(Rich, ExpressionLeft.DisplayText & vbNewLine, Colours.LeftExpression, False)
            Connection.Filter.AppendText(Rich, [Operator].DisplayText & vbNewLine, Colours.Operator, True)
            Connection.Filter.AppendText(Rich, ExpressionRight.DisplayText, Colours.RightExpression, False)
            Connection.Filter.AppendText(Rich, ")", Colours.Brace, True)
            Return Rich.Rtf
        End Using
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the index, operator and user reference, and the two children are then
    ''' replaced by their own clones so the copy's tree can be changed without touching this one.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NewExpression As FilterExpressionLogical
        NewExpression = DirectCast(Me.MemberwiseClone(), FilterExpressionLogical)
        If Not ExpressionLeft Is Nothing Then NewExpression.ExpressionLeft = DirectCast(ExpressionLeft.Clone(), FilterExpression)
        NewExpression.Operator = [Operator]
        If Not ExpressionRight Is Nothing Then NewExpression.ExpressionRight = DirectCast(ExpressionRight.Clone(), FilterExpression)
        Return NewExpression
    End Function

    ''' <summary>
    ''' Structural equality: operators must match, and each side must be Nothing on both nodes or
    ''' equal by the child's own Equals. The connection index and LastVbmUser are not compared, and
    ''' o must not be Nothing.
    ''' </summary>
    Public Overloads Function Equals(ByVal o As FilterExpressionLogical) As Boolean
        Equals = False
        If [Operator].Value <> o.Operator.Value Then Exit Function

        If ExpressionLeft Is Nothing Then
            If Not o.ExpressionLeft Is Nothing Then Exit Function
        Else
            If o.ExpressionLeft Is Nothing Then Exit Function
            If Not ExpressionLeft.Equals(o.ExpressionLeft) Then Exit Function
        End If

        If ExpressionRight Is Nothing Then
            If Not o.ExpressionRight Is Nothing Then Exit Function
        Else
            If o.ExpressionRight Is Nothing Then Exit Function
            If Not ExpressionRight.Equals(o.ExpressionRight) Then Exit Function
        End If

        Return True
    End Function

    ''' <summary>
    ''' The Boolean returned says whether evaluation ran to completion, not whether items matched;
    ''' per-item results are written into the three ByRef maps. ExpressionLeft and ExpressionRight
    ''' must both be set.
    ''' </summary>
    Public Function Evaluate(ByVal ResultFile As SortedList(Of String, VbmBudgetFileItem), ByVal ResultGroup As SortedList(Of String, VbmBudgetGroupItem), ByVal ResultBudget As SortedList(Of String, VbmBudgetItem), ByRef FilteredGuidsFile As SortedList(Of String, Boolean), ByRef FilteredGuidsGroup As SortedList(Of String, Boolean), ByRef FilteredGuidsBudget As SortedList(Of String, Boolean)) As Boolean
        Dim LeftResult As Boolean
        Dim RightResult As Boolean
        ' Each side works on its own copy seeded from the caller's maps, so neither side's results
        ' can leak into the other before Resolve combines them.
        Dim FilteredGuidsFileLeft As New SortedList(Of String, Boolean)(FilteredGuidsFile)
        Dim FilteredGuidsGroupLeft As New SortedList(Of String, Boolean)(FilteredGuidsGroup)
        Dim FilteredGuidsBudgetLeft As New SortedList(Of String, Boolean)(FilteredGuidsBudget)
        Dim FilteredGuidsFileRight As SortedList(Of String, Boolean)
        Dim FilteredGuidsGroupRight As SortedList(Of String, Boolean)
        Dim FilteredGuidsBudgetRight As SortedList(Of String, Boolean)

        LeftResult = ExpressionLeft.Evaluate(ResultFile, ResultGroup, ResultBudget, FilteredGuidsFileLeft, FilteredGuidsGroupLeft, FilteredGuidsBudgetLeft)
        ' If the left side fails, the right side is not evaluated and the caller's maps are left
        ' as they were.
        If Not LeftResult Then Return False

        ' The right-side copies are taken from the caller's original maps, unaffected by the left
        ' evaluation.
        FilteredGuidsFileRight = New SortedList(Of String, Boolean)(FilteredGuidsFile)
        FilteredGuidsGroupRight = New SortedList(Of String, Boolean)(FilteredGuidsGroup)
        FilteredGuidsBudgetRight = New SortedList(Of String, Boolean)(FilteredGuidsBudget)
        RightResult = ExpressionRight.Evaluate(ResultFile, ResultGroup, ResultBudget, FilteredGuidsFileRight, FilteredGuidsGroupRight, FilteredGuidsBudgetRight)
        If Not RightResult Then Return False

        ' Both sides succeeded, so their maps are combined into the caller's maps.
        Return Resolve(FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget, FilteredGuidsFileLeft, FilteredGuidsGroupLeft, FilteredGuidsBudgetLeft, FilteredGuidsFileRight, FilteredGuidsGroupRight, FilteredGuidsBudgetRight)
    End Function

    ''' <summary>
    ''' Walks the keys of each left-side map and looks up the same key in the right-side map, so
    ''' both child evaluations must keep the key set they were seeded with. For a key where left is
    ''' True and right is False, And writes False and Or writes True.
    ''' </summary>
    Private Function Resolve(ByRef FilteredGuidsFile As SortedList(Of String, Boolean), ByRef FilteredGuidsGroup As SortedList(Of String, Boolean), ByRef FilteredGuidsBudget As SortedList(Of String, Boolean), ByVal FilteredGuidsFileLeft As SortedList(Of String, Boolean), ByVal FilteredGuidsGroupLeft As SortedList(Of String, Boolean), ByVal FilteredGuidsBudgetLeft As SortedList(Of String, Boolean), ByVal FilteredGuidsFileRight As SortedList(Of String, Boolean), ByVal FilteredGuidsGroupRight As SortedList(Of String, Boolean), ByVal FilteredGuidsBudgetRight As SortedList(Of String, Boolean)) As Boolean
        Select Case [Operator].Value
            Case FilterExpressionLogicalOperatorValue.And
                For Each Guid As String In FilteredGuidsFileLeft.Keys
                    FilteredGuidsFile(Guid) = FilteredGuidsFileLeft(Guid) And FilteredGuidsFileRight(Guid)
                Next
                For Each Guid As String In FilteredGuidsGroupLeft.Keys
                    FilteredGuidsGroup(Guid) = FilteredGuidsGroupLeft(Guid) And FilteredGuidsGroupRight(Guid)
                Next
                For Each Guid As String In FilteredGuidsBudgetLeft.Keys
                    FilteredGuidsBudget(Guid) = FilteredGuidsBudgetLeft(Guid) And FilteredGuidsBudgetRight(Guid)
                Next
                Return True

            Case FilterExpressionLogicalOperatorValue.Or
                For Each Guid As String In FilteredGuidsFileLeft.Keys
                    FilteredGuidsFile(Guid) = FilteredGuidsFileLeft(Guid) Or FilteredGuidsFileRight(Guid)
                Next
                For Each Guid As String In FilteredGuidsGroupLeft.Keys
                    FilteredGuidsGroup(Guid) = FilteredGuidsGroupLeft(Guid) Or FilteredGuidsGroupRight(Guid)
                Next
                For Each Guid As String In FilteredGuidsBudgetLeft.Keys
                    FilteredGuidsBudget(Guid) = FilteredGuidsBudgetLeft(Guid) Or FilteredGuidsBudgetRight(Guid)
                Next
                Return True

        End Select
        ' Any operator value other than And or Or leaves the caller's maps untouched and reports
        ' failure.
        Return False
    End Function

    ''' <summary>
    ''' Exchanges the two children by cloning, taking the left copy before the left side is
    ''' overwritten; both children must be set.
    ''' </summary>
    Public Sub Swap()
        Dim ExpressionSwap As FilterExpression
        ExpressionSwap = DirectCast(ExpressionLeft.Clone(), FilterExpression)
        ExpressionLeft = DirectCast(ExpressionRight.Clone(), FilterExpression)
        ExpressionRight = ExpressionSwap
    End Sub

    ''' <summary>
    ''' Returns a new And node whose right side is a copy of Parent and whose left side is a fresh
    ''' empty filter, so a new condition appears in front of the existing one: Parent A becomes (new
    ''' And A).
    ''' </summary>
    Public Function InsertLeft(ByVal Parent As FilterExpression) As FilterExpression
        Dim Expression As FilterExpression
        Expression = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Logical)
        Expression.ExpressionLogical.InitialiseExpressions()
        Expression.ExpressionLogical.ExpressionRight = DirectCast(Parent.Clone(), FilterExpression)
        Return Expression
    End Function

    ''' <summary>
    ''' Mirror of InsertLeft: Parent A becomes (A And new), with the empty filter on the right.
    ''' </summary>
    Public Function InsertRight(ByVal Parent As FilterExpression) As FilterExpression
        Dim Expression As FilterExpression
        Expression = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Logical)
        Expression.ExpressionLogical.InitialiseExpressions()
        Expression.ExpressionLogical.ExpressionLeft = DirectCast(Parent.Clone(), FilterExpression)
        Return Expression
    End Function

    ''' <summary>
    ''' Removing the left side leaves only the right, so the caller replaces this node with a copy
    ''' of ExpressionRight.
    ''' </summary>
    Public Function DeleteLeft(ByVal Parent As FilterExpression) As FilterExpression
        Return DirectCast(ExpressionRight.Clone(), FilterExpression)
    End Function

    ''' <summary>
    ''' Removing the right side leaves only the left, so the caller replaces this node with a copy
    ''' of ExpressionLeft.
    ''' </summary>
    Public Function DeleteRight(ByVal Parent As FilterExpression) As FilterExpression
        Return DirectCast(ExpressionLeft.Clone(), FilterExpression)
    End Function

    ''' <summary>
    ''' Regroups (L op1 (RL op2 RR)) into ((L op1 RL) op2 RR); with operators shown, (A And (B Or
    ''' C)) becomes ((A And B) Or C). The right child must be a logical node.
    ''' </summary>
    Public Function RotateLeft(ByVal Parent As FilterExpression) As FilterExpression
        If ExpressionRight.Style.Value <> FilterExpressionStyleValue.Logical Then Throw New InvalidOperationException("No logical to rotate on right")

        Dim ExpressionNew As FilterExpression = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Logical)
        ExpressionNew.ExpressionLogical.InitialiseExpressions()
        ExpressionNew.ExpressionLogical.Operator.Value = ExpressionRight.ExpressionLogical.Operator.Value
        ExpressionNew.ExpressionLogical.ExpressionRight = DirectCast(ExpressionRight.ExpressionLogical.ExpressionRight.Clone(), FilterExpression)

        Dim ExpressionNewLeft As FilterExpression = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Logical)
        ExpressionNewLeft.ExpressionLogical.InitialiseExpressions()
        ExpressionNewLeft.ExpressionLogical.Operator.Value = [Operator].Value
        ExpressionNewLeft.ExpressionLogical.ExpressionLeft = DirectCast(ExpressionLeft.Clone(), FilterExpression)
        ' RL is attached by reference rather than cloned, so the returned tree shares that subtree
        ' with this node, while L and RR are copies.
        ExpressionNewLeft.ExpressionLogical.ExpressionRight = ExpressionRight.ExpressionLogical.ExpressionLeft
        ExpressionNew.ExpressionLogical.ExpressionLeft = ExpressionNewLeft

        Return ExpressionNew
    End Function

    ''' <summary>
    ''' Mirror of RotateLeft: ((LL op2 LR) op1 R) becomes (LL op2 (LR op1 R)); the left child must
    ''' be a logical node.
    ''' </summary>
    Public Function RotateRight(ByVal Parent As FilterExpression) As FilterExpression
        If ExpressionLeft.Style.Value <> FilterExpressionStyleValue.Logical Then Throw New InvalidOperationException("No logical to rotate on left")

        Dim ExpressionNew As FilterExpression = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Logical)
        ExpressionNew.ExpressionLogical.InitialiseExpressions()
        ExpressionNew.ExpressionLogical.Operator.Value = ExpressionLeft.ExpressionLogical.Operator.Value
        ExpressionNew.ExpressionLogical.ExpressionLeft = DirectCast(ExpressionLeft.ExpressionLogical.ExpressionLeft.Clone(), FilterExpression)

        Dim ExpressionNewRight As FilterExpression = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Logical)
        ExpressionNewRight.ExpressionLogical.InitialiseExpressions()
        ExpressionNewRight.ExpressionLogical.Operator.Value = [Operator].Value
        ExpressionNewRight.ExpressionLogical.ExpressionRight = DirectCast(ExpressionRight.Clone(), FilterExpression)
        ' LR is shared by reference with this node's left subtree, while LL and R are copies.
        ExpressionNewRight.ExpressionLogical.ExpressionLeft = ExpressionLeft.ExpressionLogical.ExpressionRight
        ExpressionNew.ExpressionLogical.ExpressionRight = ExpressionNewRight

        Return ExpressionNew
    End Function

    ''' <summary>
    ''' Writes a Logical element with an IsEmpty attribute, then the left child, the operator and
    ''' the right child, in the order Restore reads them back. IsEmpty reflects only whether the
    ''' left child is missing.
    ''' </summary>
    Public Sub Persist(ByVal Writer As Xml.XmlTextWriter)
        Writer.WriteStartElement("Logical")
        If ExpressionLeft Is Nothing Then
            Writer.WriteAttributeString("IsEmpty", "Y")
        Else
            Writer.WriteAttributeString("IsEmpty", "N")
        End If

        If Not ExpressionLeft Is Nothing Then ExpressionLeft.Persist(Writer, "ExpressionLeft")
        ' The operator is saved as its integer value, so the numbers behind the operator values
        ' must stay stable for saved filters to restore correctly.
        Writer.WriteElementString("Operator", CInt([Operator].Value).ToString)
        If Not ExpressionRight Is Nothing Then ExpressionRight.Persist(Writer, "ExpressionRight")

        Writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads forward to the first Logical element, rebuilds this node from it, consumes its end tag
    ''' and stops, leaving the reader just past this node for the caller.
    ''' </summary>
    Public Sub Restore(ByVal Reader As Xml.XmlTextReader, ByVal BackupVersion As Integer)
        Dim IsEmpty As String

        While Reader.Read
            Select Case Reader.NodeType
                Case Xml.XmlNodeType.Element
                    Select Case Reader.Name
                        Case "Logical"
                            ' The attribute is read by position, which relies on IsEmpty being the
                            ' first attribute, as Persist writes it.
                            IsEmpty = Reader.GetAttribute(0)
                            ' An empty node restores with both children set to Nothing, and only
                            ' the operator is read.
                            If IsEmpty = "Y" Then
                                Reader.Read()
                                Reader.Read()
                                ExpressionLeft = Nothing
                                [Operator].Value = CType(CInt(Reader.ReadElementString("Operator")), FilterExpressionLogicalOperatorValue)
                                ExpressionRight = Nothing
                            Else
                                ' Children are created as filter-style expressions and then
                                ' overwritten by their own Restore, which reads the saved style;
                                ' the left child, operator and right child must appear in the same
                                ' order Persist wrote them.
                                ExpressionLeft = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Filter)
                                ExpressionLeft.ExpressionLogical.InitialiseExpressions()
                                ExpressionLeft.Restore(Reader, BackupVersion)
                                [Operator].Value = CType(CInt(Reader.ReadElementString("Operator")), FilterExpressionLogicalOperatorValue)
                                ExpressionRight = New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Filter)
                                ExpressionRight.ExpressionLogical.InitialiseExpressions()
                                ExpressionRight.Restore(Reader, BackupVersion)
                            End If
                            Reader.ReadEndElement()
                            Exit While
                    End Select
            End Select
        End While
    End Sub

    ''' <summary>
    ''' Pushes global properties down both sides, then takes the left child's user, or the right
    ''' child's if the left has none.
    ''' </summary>
    Public Sub ApplyGlobalFilterProperties()
        ExpressionLeft.ApplyGlobalFilterProperties()
        ExpressionRight.ApplyGlobalFilterProperties()
        LastVbmUser = ExpressionLeft.LastVbmUser
        If LastVbmUser Is Nothing Then LastVbmUser = ExpressionRight.LastVbmUser
    End Sub

    ''' <summary>
    ''' Prompts the left side first; if it returns False, the right side is never prompted and False
    ''' is passed up.
    ''' </summary>
    Public Function PromptForValues() As Boolean
        If Not ExpressionLeft.PromptForValues Then Return False
        If Not ExpressionRight.PromptForValues Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The node is allowed only when both sides are; the right side is not checked once the left
    ''' one fails.
    ''' </summary>
    Public Function IsAllowed() As Boolean
        If Not ExpressionLeft.IsAllowed Then Return False
        If Not ExpressionRight.IsAllowed Then Return False
        Return True
    End Function
End Class

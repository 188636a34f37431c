' Turns a SQL-like query text into a csDtoQueryItem. The grammar table is loaded once in the
' constructor, and Parse uses it to build a SyntaxNode tree from the parser's tokens and
' reductions. ParseQueryDTO then walks that tree top down, and each Parse method dispatches on
' rule names or symbol names, writing into the one csDtoQueryItem passed along. SET statements set
' the debug flag and query mode, the column list appends output items, FROM splits the product and
' table codes, WHERE appends filters, and ORDER BY marks sort order on output items. ORDER BY
' looks its columns up among output items that are already appended, so it only sees columns
' handled before it in the tree.
Imports Agora.Engine.csDtoQuery


Friend Class AlriVikqlParser
	''' <summary>
	''' Built once per parser instance and shared by every Parse call; each call creates its own
	''' Parser over this grammar.
	''' </summary>
	Dim _grammar As Agora.Engine.Gold.Grammar

	Public Sub New()
		Dim myStream As IO.Stream
		' The compiled grammar table must be embedded in this assembly under the class
		' namespace plus ".FENTENO-SQL.cgt". It is read once, when the parser is constructed.
		myStream = Me.GetType().Assembly.GetManifestResourceStream(Me.GetType.Namespace & ".FENTENO-SQL.cgt")
		Dim binReader As New IO.BinaryReader(myStream)
		_grammar = New Agora.Engine.Gold.Grammar(binReader)
	End Sub


	''' <summary>
	''' Starts from empty filter and output lists with DebugMode off, so anything the tree does not
	''' mention keeps these defaults. Errors from Parse propagate as exceptions and no item is
	''' returned.
	''' </summary>
	Public Function ParseQueryDTO(ByVal querySqlBuffer As String) As csDtoQueryItem
		Dim q As New csDtoQueryItem()
		q.FilterList = New csDtoQueryFilterList()
		q.OutputList = New csDtoQueryOuputList()
		q.DebugMode = False
		ParseQuery(q, Me.Parse(querySqlBuffer))
		Return q
	End Function

	' ************************************************************************************************
	Private Sub ParseQuery(ByVal q As csDtoQueryItem, ByVal selectnode As SyntaxNode)
		' Only non-terminal children are dispatched; leaf tokens such as separators are skipped,
		' and a rule name that matches no Case is silently ignored.
		For Each child As SyntaxNode In selectnode.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<Set Stm>"
						ParseSet(q, child)
					Case "<Select Stm>"
						ParseSelect(q, child)
				End Select
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseSet(ByVal q As csDtoQueryItem, ByVal selectnode As SyntaxNode)
		For Each child As SyntaxNode In selectnode.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<Set Debug>"
						q.DebugMode = True
					' The mode keyword is a leaf inside the <QueryMode> child; each leaf seen
					' overwrites QueryMode, so if several leaves were present the last one would
					' win.
					Case "<Set QueryMode>"
						For Each node As SyntaxNode In child.Nodes
							If Not node.IsLeafNode Then
								Select Case node.Rule.Name
									Case "<QueryMode>"
										For Each rt As SyntaxNode In node.Nodes
											If rt.IsLeafNode Then
												Select Case rt.Symbol.Name
													Case "DETAIL_REPORT"
														q.QueryMode = LS_QUERY_MODE.IS_DETAIL_REPORT
													Case "SUMMARY_REPORT"
														q.QueryMode = LS_QUERY_MODE.IS_SUMMARY_REPORT
													Case "SUMMARY_LINK"
														q.QueryMode = LS_QUERY_MODE.IS_SUMMARY_LINK
													Case "DATA_LINK"
														q.QueryMode = LS_QUERY_MODE.IS_DATA_LINK
													Case "TASK"
														q.QueryMode = LS_QUERY_MODE.IS_TASK
													' Any other leaf under <QueryMode> resets the mode
													' to IS_NONE rather than leaving the earlier value.
													Case Else
														q.QueryMode = LS_QUERY_MODE.IS_NONE
												End Select
											End If
										Next
								End Select
							Else
								' The SET and QUERYMODE keywords carry no data and are matched
								' only to be skipped.
								Select Case node.Symbol.Name
									Case "SET"
									Case "QUERYMODE"
								End Select
							End If
						Next
				End Select
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseSelect(ByVal q As csDtoQueryItem, ByVal selectnode As SyntaxNode)
		' Clauses are handled in tree order, which matters because ParseOrderBy searches the
		' output items that ParseColumns has already appended.
		For Each child As SyntaxNode In selectnode.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<Columns>"
						ParseColumns(q, child)
					Case "<From Clause>"
						ParseFrom(q, child)
					Case "<Where Clause>"
						ParseWhere(q, child)
					Case "<Group Clause>"
						ParseGroup(q, child)
					Case "<Order Clause>"
						ParseOrderBy(q, child)
				End Select
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseColumns(ByVal q As csDtoQueryItem, ByVal columnsnode As SyntaxNode)
		For Each child As SyntaxNode In columnsnode.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<Restriction>"
						ParseColumnRestriction(q, child)
					Case "<Column List>"
						ParseColumnList(q, child)
				End Select
			Else
				' * Case  ';tabname.* from tabname;
				Dim upperbound As Integer
				If q.OutputList.Item Is Nothing Then
					upperbound = 0
				Else
					upperbound = q.OutputList.Item.GetUpperBound(0) + 1
				End If
				ReDim Preserve q.OutputList.Item(upperbound)
				q.OutputList.Item(upperbound) = New csDtoQueryOutputItem()
				q.OutputList.Item(upperbound).CodePath = "*"
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseColumnRestriction(ByVal q As csDtoQueryItem, ByVal restrictionnode As SyntaxNode)
		' TopMode is reset first, so a restriction with no integer leaves the mode at IS_NONE. The
		' integer sets the row count, and a PERCENT leaf after it switches the mode to IS_PERCENT
		' while Top keeps the number; for example, TOP 10 PERCENT gives Top = 10 with IS_PERCENT.
		' CInt raises an OverflowException for a literal beyond the Integer range.
		q.FilterList.TopMode = LS_QUERY_TOP.IS_NONE
		For Each child As SyntaxNode In restrictionnode.Nodes
			If child.IsLeafNode Then
				Select Case child.Symbol.Name
					Case "TOP"
					Case "IntegerLiteral"
						q.FilterList.Top = CInt(child.Text)
						q.FilterList.TopMode = LS_QUERY_TOP.IS_ROWS
					Case "PERCENT"
						q.FilterList.TopMode = LS_QUERY_TOP.IS_PERCENT
				End Select
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseColumnList(ByVal q As csDtoQueryItem, ByVal columnlistnode As SyntaxNode)
		' The column list is right-recursive, so nested <Column List> nodes are descended and each
		' <Column Item> is appended in the order met, which fixes the 1-based positions that ORDER
		' BY ordinals refer to.
		For Each child As SyntaxNode In columnlistnode.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name

					Case "<Column Item>"
						ParseColumnItem(q, child)
					Case "<Column List>"
						ParseColumnList(q, child)
				End Select
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseColumnItem(ByVal q As csDtoQueryItem, ByVal columnItemNode As SyntaxNode)
		Dim colItem As New csDtoQueryOutputItem
		For Each node As SyntaxNode In columnItemNode.Nodes
			' Leaves directly under the item are the alias part: an Id is used as written, while a
			' StringLiteral alias has its double quotes removed.
			If node.IsLeafNode Then
				Select Case node.Symbol.Name
					Case "Id"
						colItem.Alaise = node.Text
					Case "AS"
					Case "StringLiteral"
						colItem.Alaise = node.Text.Replace("""", "")
				End Select

			Else
				' The non-leaf child is the column expression. A non-leaf inside it is an
				' aggregate call whose tokens set ExtractType and CodePath, and a leaf inside it
				' is either a unary minus, which sets ReverseSign, or a plain Id.
				For Each node2 As SyntaxNode In node.Nodes
					If Not node2.IsLeafNode Then
						' Reset for each aggregate node, so DISTINCT only upgrades the aggregate
						' it appears in.
						Dim isDistinct As Boolean = False
						For Each rt As SyntaxNode In node2.Nodes
							Select Case rt.Symbol.Name
								Case "Id"
									' Square brackets are stripped from Ids, so "[Sales.Amount]"
									' is stored as Sales.Amount. ParseOrderList relies on this
									' when it re-adds the brackets to compare.
									colItem.CodePath = rt.Text.Replace("[", "").Replace("]", "")
								Case "Count"
									colItem.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_COUNT
								Case "Avg"
									colItem.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_AVERAGE
								Case "Min"
									colItem.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MIN
								Case "Max"
									colItem.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MAX
								Case "Sum"
									colItem.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM
								Case "DISTINCT"
									isDistinct = True
								Case "*"
									colItem.CodePath = "*"
								Case "("
								Case ")"
							End Select
						Next
						' DISTINCT, written before the aggregate (DISTINCT SUM(x)) or inside it
						' (SUM(DISTINCT x)), upgrades it. Min and Max have no distinct form and
						' stay as they are.
						If isDistinct Then
							Select Case colItem.ExtractType
								Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_AVERAGE
									colItem.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_AVERAGE
								Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_COUNT
									colItem.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_COUNT
								Case LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM
									colItem.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_SUM
							End Select
						End If
					Else
						Select Case node2.Symbol.Name
							Case "-"
								colItem.ReverseSign = True
							Case "Id"
								colItem.CodePath = node2.Text.Replace("[", "").Replace("]", "")
						End Select
					End If
				Next
			End If
		Next

		' Appends to the output array: when it is Nothing the new slot is index 0, otherwise it is
		' one past the current upper bound, and ReDim Preserve grows the array by one while
		' keeping earlier items.
		Dim upperbound As Integer
		If q.OutputList.Item Is Nothing Then
			upperbound = 0
		Else
			upperbound = q.OutputList.Item.GetUpperBound(0) + 1
		End If
		ReDim Preserve q.OutputList.Item(upperbound)
		q.OutputList.Item(upperbound) = colItem
	End Sub

	' ************************************************************************************************
	Private Sub ParseFrom(ByVal q As csDtoQueryItem, ByVal selectnode As SyntaxNode)
		For Each child As SyntaxNode In selectnode.Nodes
			Select Case child.Symbol.Name
				Case "FROM"
				Case "Id"
					' The FROM Id is split on dots. With exactly two parts, "P.T" gives
					' ProductCode P and TableCode T. With more parts, the table is the last part
					' and the product is everything before the last dot, so "A.B.C" gives
					' ProductCode "A.B" and TableCode "C".
					Dim sCodePath As String = child.Text.Replace("[", "").Replace("]", "")
					Dim splitArray As String() = sCodePath.Split(".".ToCharArray)
					If splitArray.GetUpperBound(0) = 1 Then
						q.ProductCode = splitArray(0)
						q.TableCode = splitArray(1)
					Else
						q.ProductCode = sCodePath.Substring(0, sCodePath.LastIndexOf("."c))
						q.TableCode = splitArray(splitArray.GetUpperBound(0))
					End If

			End Select
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseWhere(ByVal q As csDtoQueryItem, ByVal node As SyntaxNode)
		For Each child As SyntaxNode In node.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<Expression>"
						' The top-level expression starts in AND mode, so its first predicate is
						' always combined with AND.
						ParseWhereExpression(q, child, True)
				End Select
			Else
				Select Case child.Symbol.Name
					Case "WHERE"
				End Select
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseWhereExpression(ByVal q As csDtoQueryItem, ByVal node As SyntaxNode, ByVal AndMode As Boolean)
		' AndMode applies to predicates directly under this node. A nested <Expression> gets the
		' connector seen most recently before it, which defaults to AND when no AND or OR leaf has
		' come yet.
		Dim currentAndMode As Boolean = True
		For Each child As SyntaxNode In node.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<Pred Exp>"
						ParseWherePredExpression(q, child, AndMode)
					Case "<Expression>"
						ParseWhereExpression(q, child, currentAndMode)
				End Select
			Else
				Select Case child.Symbol.Name
					Case "AND"
						currentAndMode = True
					Case "OR"
						currentAndMode = False
				End Select
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseWherePredExpression(ByVal q As csDtoQueryItem, ByVal node As SyntaxNode, ByVal AndMode As Boolean)
		Dim lowerBound As String = ""
		Dim upperBound As String = ""
		Dim id As String = ""
		' The rule is told apart by comparing its definition text, so these strings must match the
		' compiled grammar exactly. A predicate whose definition matches no Case below adds no
		' filter.
		Dim isBetween As Boolean = (node.Rule.Definition = "Id BETWEEN <LiteralValue> AND <LiteralValue>")
		Dim isFirstBetween = False
		For Each child As SyntaxNode In node.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<LiteralValue>"
						' In a BETWEEN, the first literal is the lower bound and the second the
						' upper; for every other rule the single literal lands in upperBound,
						' which is then passed as value1.
						If isBetween AndAlso Not isFirstBetween Then
							isFirstBetween = True
							lowerBound = GetLiteralValue(child)
						Else
							upperBound = GetLiteralValue(child)
						End If
					Case "<Tuple>"
						upperBound = GetTupleValue(child)
				End Select
			Else
				Select Case child.Symbol.Name
					Case "Id"
						id = child.Text.Replace("[", "").Replace("]", "")
					Case "StringLiteral"
						' The surrounding quote characters are cut off by dropping the first and
						' last character, so 'AB%' becomes AB%.
						upperBound = child.Text.Substring(1, child.Text.Length - 2)
				End Select
			End If
		Next

		Select Case node.Rule.Definition

			Case "Id BETWEEN <LiteralValue> AND <LiteralValue>"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_BETWEEN, lowerBound, upperBound, AndMode)
			' Null tests and IN do not use a dedicated action. They use IS_NONE and mark the
			' condition in value1 with "<IS NOT NULL>", "<IS NULL>" or a "<<" prefix before the
			' comma list, so x IN (1,2,'a') stores "<<1,2,a".
			Case "Id NOT IS NULL"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_NONE, "<IS NOT NULL>", "", AndMode)
			Case "Id IS NULL"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_NONE, "<IS NULL>", "", AndMode)
			Case "Id LIKE StringLiteral"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_LIKE, upperBound, "", AndMode)
			Case "Id NOT LIKE StringLiteral"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_NOT_LIKE, upperBound, "", AndMode)
			Case "Id IN <Tuple>"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_NONE, "<<" & upperBound, "", AndMode)
			Case "Id = <LiteralValue>"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_EQUAL, upperBound, "", AndMode)
			Case "Id '<''>' <LiteralValue>", "Id '!''=' <LiteralValue>"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL, upperBound, "", AndMode)
			Case "Id '>' <LiteralValue>"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_GREATER_THAN, upperBound, "", AndMode)
			Case "Id '>'= <LiteralValue>"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_GREATER_THAN_EQUAL_TO, upperBound, "", AndMode)
			Case "Id '<' <LiteralValue>"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_LESS_THAN, upperBound, "", AndMode)
			Case "Id '<'= <LiteralValue>"
				AddQueryFilter(q, id, LS_QUERY_FILTER_ACTION.IS_LESS_THAN_OR_EQUAL_TO, upperBound, "", AndMode)

		End Select
	End Sub

	' ************************************************************************************************
	Private Function GetTupleValue(ByVal node As SyntaxNode) As String
		' A subquery tuple yields an empty string, so an IN with a subquery stores just "<<".
		For Each child As SyntaxNode In node.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<Select Stm>"
						Return ""
					Case "<Literal List>"
						Return GetLiteralListValue(child)
				End Select
			End If
		Next
		Return ""
	End Function

	' ************************************************************************************************
	Private Function GetLiteralListValue(ByVal node As SyntaxNode) As String
		' The recursive overload puts a comma before every value, and Substring(1) removes the
		' leading one: for (1,2,3) it builds ",1", then ",1,2", then ",1,2,3", and returns
		' "1,2,3".
		Dim ReturnValue As String = GetLiteralListValue(node, "")
		Return ReturnValue.Substring(1)
	End Function

	' ************************************************************************************************
	Private Function GetLiteralListValue(ByVal node As SyntaxNode, ByVal CurrentList As String) As String
		' Values in this node are appended in order until a nested <Literal List> is met. The
		' recursion's result is then returned directly, so children that come after the nested
		' list in the same node are not visited.
		For Each child As SyntaxNode In node.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<LiteralValue>"
						CurrentList = CurrentList & "," & GetLiteralValue(child)
					Case "<Literal List>"
						Return GetLiteralListValue(child, CurrentList)
				End Select
			End If
		Next
		Return CurrentList
	End Function

	' ************************************************************************************************
	Private Function GetLiteralValue(ByVal node As SyntaxNode) As String
		' Returns the first literal token found: numbers as written and strings without their
		' enclosing quotes. A node with no literal token gives an empty string.
		For Each child As SyntaxNode In node.Nodes
			Select Case child.Symbol.Name
				Case "IntegerLiteral", "RealLiteral"
					Return child.Text
				Case "StringLiteral"
					Return child.Text.Substring(1, child.Text.Length - 2)
			End Select
		Next
		Return ""
	End Function

	' ************************************************************************************************
	Private Sub ParseGroup(ByVal q As csDtoQueryItem, ByVal node As SyntaxNode)

	End Sub

	' ************************************************************************************************
	Private Sub ParseOrderBy(ByVal q As csDtoQueryItem, ByVal node As SyntaxNode)
		For Each child As SyntaxNode In node.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<Order List>"
						' The reduction number of the outermost <Order List> is passed down so
						' that each nested list can work out its position relative to it.
						ParseOrderList(q, child, child.ReductionNumber)
				End Select
			Else
				Select Case child.Symbol.Name
					Case "ORDER"
					Case "BY"
				End Select
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub ParseOrderList(ByVal q As csDtoQueryItem, ByVal node As SyntaxNode, ByVal OriginalReductionNumber As Integer)
		' Tracks the output item named by the last Id or ordinal in this node, so a following DESC
		' knows which item to change; -1 means none matched and DESC is ignored.
		Dim currentOrderColumnIndex As Integer = -1
		For Each child As SyntaxNode In node.Nodes
			If Not child.IsLeafNode Then
				Select Case child.Rule.Name
					Case "<Order List>"
						ParseOrderList(q, child, OriginalReductionNumber)
					Case "<Order Type>"
						For Each rt As SyntaxNode In child.Nodes
							Select Case rt.Symbol.Name
								Case "ASC"
								Case "DESC"
									If Not currentOrderColumnIndex = -1 Then
										q.OutputList.Item(currentOrderColumnIndex).SortMode = LS_QUERY_OUTPUT_SORT.IS_DESCENDING
									End If
							End Select
						Next
				End Select
			Else
				Select Case child.Symbol.Name
					Case "Id"
						currentOrderColumnIndex = -1
						If q.OutputList.Item IsNot Nothing Then
							For Each qo As csDtoQueryOutputItem In q.OutputList.Item
								' The ORDER BY Id matches only when it is written in brackets and
								' equals a stored CodePath. If several items match, the last one
								' found wins.
								If "[" & qo.CodePath & "]" = child.Text Then
									currentOrderColumnIndex = Array.IndexOf(q.OutputList.Item, qo)
								End If
							Next
						End If
						If currentOrderColumnIndex <> -1 Then
							' Reduction numbers grow as rules are reduced, so a parent always has
							' a higher number than its children. The outermost list gives
							' SortIndex 1, and a nested list reduced two numbers earlier (for
							' example 10 against an outer 12) gives SortIndex 3.
							q.OutputList.Item(currentOrderColumnIndex).SortIndex = OriginalReductionNumber - node.ReductionNumber + 1
							q.OutputList.Item(currentOrderColumnIndex).SortMode = LS_QUERY_OUTPUT_SORT.IS_ASCENDING
						End If

					Case "IntegerLiteral"
						' Ordinals are 1-based, so ORDER BY 2 targets output item index 1. An
						' ordinal past the last item sets the index back to -1, so no sort is
						' recorded and a following DESC is ignored.
						currentOrderColumnIndex = CInt(child.Text) - 1
						If q.OutputList.Item IsNot Nothing Then
							If q.OutputList.Item.GetUpperBound(0) >= currentOrderColumnIndex Then
								q.OutputList.Item(currentOrderColumnIndex).SortIndex = OriginalReductionNumber - node.ReductionNumber + 1
								q.OutputList.Item(currentOrderColumnIndex).SortMode = LS_QUERY_OUTPUT_SORT.IS_ASCENDING
							Else
								currentOrderColumnIndex = -1
							End If
						End If
				End Select
			End If
		Next
	End Sub

	' ************************************************************************************************
	Private Sub AddQueryFilter(ByVal q As csDtoQueryItem, ByVal codepath As String, ByVal action As LS_QUERY_FILTER_ACTION, ByVal value1 As String, ByVal value2 As String, ByVal andmode As Boolean)
		' Uses the same grow-by-one append as the output list. Value always gets two slots: value2
		' is only non-empty for BETWEEN, and value1 holds the operand or marker.
		Dim fup As Integer
		If q.FilterList.Item Is Nothing Then
			fup = 0
		Else
			fup = q.FilterList.Item.GetUpperBound(0) + 1
		End If
		ReDim Preserve q.FilterList.Item(fup)
		q.FilterList.Item(fup) = New csDtoQueryFilterItem
		q.FilterList.Item(fup).CodePath = codepath
		q.FilterList.Item(fup).Value = New String(1) {}
		q.FilterList.Item(fup).Value(0) = value1
		q.FilterList.Item(fup).Value(1) = value2
		q.FilterList.Item(fup).Action = action
	End Sub


#Region " Gold SyntaxNode Tree Parser code "
	' ****************************************************************************************************************
	Friend Function Parse(ByVal buffer As String) As SyntaxNode
		' Counts reductions so that each rule node gets a distinct, increasing number, which
		' ParseOrderList turns into sort positions.
		Dim rulecount As Integer = 0
		Dim Parser As New Agora.Engine.Gold.Parser(buffer, _grammar)
		Do

			' Each Parse() call advances the parser by one step and reports what happened. The
			' loop only ends by returning the root on Accept or by throwing on one of the error
			' results.
			Select Case (Parser.Parse())
				Case Agora.Engine.Gold.ParseMessageEnum.LexicalError
					'Cannot recognize token
					'Parser.TokenText holds the unrecognized text
					Throw New Exception("Cannot Recognize Token '" & Parser.TokenText & "'")


				Case Agora.Engine.Gold.ParseMessageEnum.SyntaxError
					'Expecting a different token
					Dim ExpectingTokens As New IO.StringWriter()
					' The expected symbol names are joined with ", " after each one, so the
					' message ends with a trailing separator.
					For Each symbol As Agora.Engine.Gold.Symbol In Parser.GetExpectedTokens.ToArray()
						ExpectingTokens.Write(symbol.Name)
						ExpectingTokens.Write(", ")
					Next
					Throw New Exception("Expecting one of the following tokens: " & ExpectingTokens.ToString())

				Case Agora.Engine.Gold.ParseMessageEnum.InternalError
					Throw New Exception("Error in LR state engine")

				Case Agora.Engine.Gold.ParseMessageEnum.CommentError
					'Unexpected end of file
					Throw New Exception("Unexpected End of file")

				Case Agora.Engine.Gold.ParseMessageEnum.Accept
					'DOM is returned by the parser
					Return DirectCast(Parser.TokenSyntaxnode, SyntaxNode)

				Case Agora.Engine.Gold.ParseMessageEnum.TokenRead
					'A Terminal was read
					Parser.TokenSyntaxnode = New SyntaxNode(Parser.TokenSymbol, Parser.TokenText, Parser.TokenString, Parser.TokenLineNumber, Parser.TokenLinePosition)

				Case Agora.Engine.Gold.ParseMessageEnum.Reduction
					'A Rule was Reduced
					rulecount += 1
					' Child nodes are added in reduction order, which matches their left-to-right
					' order in the rule; the tree walkers depend on this order, for example for
					' the BETWEEN bounds.
					Dim Node As New SyntaxNode(Parser.ReductionRule, rulecount)
					For rIndex As Integer = 0 To Parser.ReductionCount - 1
						Node.Nodes.Add(DirectCast(Parser.GetReductionSyntaxNode(rIndex), SyntaxNode))
					Next
					Parser.TokenSyntaxnode = Node
			End Select
		Loop
	End Function
#End Region



End Class

' The GOLD parser engine that AlriVikqlParser and SyntaxNode drive. Grammar reads the grammar
' description the engine ships as FENTENO-SQL.cgt (parameters, terminals, rules in BNF) and builds
' its LR(1) tables; Parser reads a text with it and reports to its caller each token read and
' each rule reduced, so that the caller builds the tree, and Accept or the error met.
Imports System.Text.RegularExpressions

Namespace Gold

    ''' <summary>
    ''' Parse returns one of these after each step. Empty is used only between TokenNext and Parse
    ''' and means a token or end of text was read. After TokenRead or Reduction the caller sets
    ''' TokenSyntaxnode and calls Parse again. Accept and the error values end the parse.
    ''' </summary>
    Public Enum ParseMessageEnum
        Empty = 0
        TokenRead = 1
        Reduction = 2
        Accept = 3
        NotLoadedError = 4
        LexicalError = 5
        SyntaxError = 6
        CommentError = 7
        InternalError = 8
    End Enum

    ''' <summary>
    ''' End is given only to the single EOF symbol. Both End and Terminal symbols count as their own
    ''' FIRST set in TablesBuild.
    ''' </summary>
    Public Enum SymbolTypeEnum
        NonTerminal = 0
        Terminal = 1
        [End] = 3
    End Enum

    ''' <summary>
    ''' Index is the symbol's position in Grammar.Symbols. It keys the FIRST and nullable arrays,
    ''' the item lookaheads and the Actions and Gotos dictionaries.
    ''' </summary>
    Public Class Symbol
        Public Name As String = ""
        Public Kind As SymbolTypeEnum = SymbolTypeEnum.Terminal
        Public Index As Integer
        ' A terminal with a pattern matches it; one without matches its name as written.
        Friend Pattern As Regex
    End Class

    ''' <summary>
    ''' Index is the rule's position in Grammar.Rules. A reduce action stores it as -Index-1, so
    ''' rule 0 becomes -1.
    ''' </summary>
    Public Class Rule
        ' The head as written in the grammar, e.g. "<Select Stm>".
        Public Name As String = ""
        ' The right-hand side as written in the grammar, e.g. "Id '>'= <LiteralValue>".
        Public Definition As String = ""
        Public Index As Integer
        Public Head As Symbol
        ''' <summary>
        ''' The right-hand side in order; it is empty for an empty alternative. Its count is the
        ''' number of stack entries a reduction pops.
        ''' </summary>
        Public Symbols As New List(Of Symbol)
    End Class

    Partial Public Class Grammar
        ''' <summary>
        ''' Keys are compared without case. The quotes around a value are already stripped. The
        ''' names read are "Start Symbol", "Case Sensitive", "Comment Start", "Comment End" and
        ''' "Comment Line".
        ''' </summary>
        Public ReadOnly Parameters As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Symbols As New List(Of Symbol)
        Public ReadOnly Rules As New List(Of Rule)
        ''' <summary>
        ''' EOF is created with index 0 before the grammar is read, so every terminal and
        ''' nonterminal gets an index of 1 or more.
        ''' </summary>
        Friend EofSymbol As Symbol
        Friend StartSymbol As Symbol
        ''' <summary>
        ''' This affects only terminals matched as written. Pattern terminals use their regular
        ''' expression as given.
        ''' </summary>
        Friend CaseSensitive As Boolean
        ' Per state: terminal index -> action (>= 0 shift to that state, < 0 reduce rule -action-1,
        ' ACTION_ACCEPT accept); nonterminal index -> state after the reduction.
        Friend Actions As New List(Of Dictionary(Of Integer, Integer))
        ''' <summary>
        ''' Indexed by state, parallel to Actions; each entry maps a nonterminal index to the state
        ''' after the reduction.
        ''' </summary>
        Friend Gotos As New List(Of Dictionary(Of Integer, Integer))
        ''' <summary>
        ''' This value differs from every shift (&gt;= 0) and from -RuleIndex-1 for any rule index
        ''' below Integer.MaxValue.
        ''' </summary>
        Friend Const ACTION_ACCEPT As Integer = Integer.MinValue

        ''' <summary>
        ''' Name lookup for find-or-create, one map per kind so a terminal and a nonterminal may
        ''' share a name. The default comparer makes these keys case-sensitive.
        ''' </summary>
        Private mTerminals As New Dictionary(Of String, Symbol)
        Private mNonTerminals As New Dictionary(Of String, Symbol)

        ''' <summary>
        ''' The whole base stream is read as UTF-8 text from its current position. The order
        ''' matters: EOF first so it takes index 0, then the grammar, then the tables. A malformed
        ''' grammar or a table conflict throws FormatException.
        ''' </summary>
        Public Sub New(ByVal reader As System.IO.BinaryReader)
            Dim Text As String = New IO.StreamReader(reader.BaseStream, System.Text.Encoding.UTF8).ReadToEnd()
            EofSymbol = New Symbol With {.Name = "EOF", .Kind = SymbolTypeEnum.End, .Index = 0}
            Symbols.Add(EofSymbol)
            GrammarRead(Text)
            TablesBuild()
        End Sub

        ' ----------------------------------------------------------------------------------------
        ' The grammar description: "!" starts a comment line; "Name" = 'value' sets a parameter;
        ' Terminal = pattern (.NET regular expression) defines a terminal; <Head> ::= symbols
        ' starts a rule, and each following line starting with "|" adds an alternative (empty
        ' when nothing follows it). Terminals used in rules and not defined are matched as
        ' written; inside a terminal a quoted part 'x' stands for x.
        Private Sub GrammarRead(ByVal Text As String)
            ' Head carries over to the following "|" lines. Parameter and terminal lines reset it,
            ' so a "|" after them throws.
            Dim Head As Symbol = Nothing
            ' Rule bodies are kept as text and split only after the whole file is read. So
            ' terminals defined anywhere, and every head, get their indexes before terminals first
            ' seen in a body.
            Dim Alternatives As New List(Of KeyValuePair(Of Symbol, String))
            ' Removing CR makes CRLF and LF files split into the same lines.
            For Each RawLine As String In Text.Replace(vbCr, "").Split(CChar(vbLf))
                Dim Line As String = RawLine.Trim()
                If Line = "" OrElse Line.StartsWith("!") Then Continue For
                If Line.StartsWith("|") Then
                    If Head Is Nothing Then Throw New FormatException("Grammar: alternative without a rule: " & Line)
                    Alternatives.Add(New KeyValuePair(Of Symbol, String)(Head, Line.Substring(1).Trim()))
                ElseIf Line.StartsWith("<") Then
                    ' Everything before "::=" is the head. "<Select Stm> ::= x" gives the head
                    ' name "Select Stm" once NonTerminalGet strips the brackets.
                    Dim Pos As Integer = Line.IndexOf("::=")
                    If Pos < 0 Then Throw New FormatException("Grammar: rule without ::= : " & Line)
                    Head = NonTerminalGet(Line.Substring(0, Pos).Trim())
                    Alternatives.Add(New KeyValuePair(Of Symbol, String)(Head, Line.Substring(Pos + 3).Trim()))
                Else
                    Head = Nothing
                    ' The line splits at its first "=". A terminal's pattern may therefore contain
                    ' "=", but its name cannot. For example, "Start Symbol" = 'Query' yields the
                    ' key Start Symbol with the value Query.
                    Dim Pos As Integer = Line.IndexOf("=")
                    If Pos < 0 Then Throw New FormatException("Grammar: line not understood: " & Line)
                    Dim Name As String = Line.Substring(0, Pos).Trim()
                    Dim Value As String = Line.Substring(Pos + 1).Trim()
                    If Name.StartsWith("""") Then
                        ' Single quotes are removed only when both ends have one and the value has
                        ' at least two characters, so 'TRUE' becomes TRUE.
                        If Value.Length >= 2 AndAlso Value.StartsWith("'") AndAlso Value.EndsWith("'") Then Value = Value.Substring(1, Value.Length - 2)
                        Parameters(Name.Trim(""""c)) = Value
                    Else
                        ' The \G anchor makes Match(text, pos) succeed only at pos, never further
                        ' on. No RegexOptions are given, so patterns keep their own case rules.
                        ' Redefining a name replaces its pattern.
                        TerminalGet(Name).Pattern = New Regex("\G(?:" & Value & ")")
                    End If
                End If
            Next
            ' Only the value TRUE, in any case, turns case sensitivity on.
            CaseSensitive = (Parameters.ContainsKey("Case Sensitive") AndAlso Parameters("Case Sensitive").ToUpperInvariant() = "TRUE")
            If Not Parameters.ContainsKey("Start Symbol") Then Throw New FormatException("Grammar: no ""Start Symbol""")
            ' NonTerminalGet accepts the name with or without brackets. If the start symbol has no
            ' rule, TablesBuild throws.
            StartSymbol = NonTerminalGet(Parameters("Start Symbol"))

            For Each Alternative In Alternatives
                Dim NewRule As New Rule With {.Index = Rules.Count, .Head = Alternative.Key, .Name = "<" & Alternative.Key.Name & ">"}
                Dim Written As New List(Of String)
                Dim Source As String = Alternative.Value
                Dim I As Integer = 0
                Do While I < Source.Length
                    ' Whitespace separates symbols. A quoted part is skipped whole by the inner
                    ' loop, so it may contain blanks.
                    If Char.IsWhiteSpace(Source(I)) Then I += 1 : Continue Do
                    Dim Start As Integer = I
                    If Source(I) = "<"c Then
                        ' A nonterminal ends at its first ">". So "<a>b" yields <a> and then a
                        ' terminal b.
                        Dim Close As Integer = Source.IndexOf(">"c, I)
                        If Close < 0 Then Throw New FormatException("Grammar: unclosed <: " & Source)
                        I = Close + 1
                        NewRule.Symbols.Add(NonTerminalGet(Source.Substring(Start, I - Start)))
                    Else
                        Dim Name As New System.Text.StringBuilder()
                        Do While I < Source.Length AndAlso Not Char.IsWhiteSpace(Source(I))
                            If Source(I) = "'"c Then
                                Dim Close As Integer = Source.IndexOf("'"c, I + 1)
                                If Close < 0 Then Throw New FormatException("Grammar: unclosed quote: " & Source)
                                ' The quote marks are dropped and parts join. For example, "'>'="
                                ' becomes the terminal ">=", and "Id" stays Id.
                                Name.Append(Source, I + 1, Close - I - 1)
                                I = Close + 1
                            Else
                                Name.Append(Source(I))
                                I += 1
                            End If
                        Loop
                        NewRule.Symbols.Add(TerminalGet(Name.ToString()))
                    End If
                    ' Each symbol's raw text, quotes included, is kept. Joining with single spaces
                    ' makes Definition independent of the original spacing.
                    Written.Add(Source.Substring(Start, I - Start))
                Loop
                NewRule.Definition = String.Join(" ", Written.ToArray())
                Rules.Add(NewRule)
            Next
        End Sub

        ''' <summary>
        ''' Finds the terminal by exact name, or creates it with the next free index in Symbols.
        ''' </summary>
        Private Function TerminalGet(ByVal Name As String) As Symbol
            Dim Found As Symbol = Nothing
            If Not mTerminals.TryGetValue(Name, Found) Then
                Found = New Symbol With {.Name = Name, .Kind = SymbolTypeEnum.Terminal, .Index = Symbols.Count}
                Symbols.Add(Found)
                mTerminals.Add(Name, Found)
            End If
            Return Found
        End Function

        Private Function NonTerminalGet(ByVal Written As String) As Symbol
            ' Every leading "<" and trailing ">" is stripped, so "<Expr>" and "Expr" name the same
            ' symbol.
            Dim Name As String = Written.Trim().TrimStart("<"c).TrimEnd(">"c)
            Dim Found As Symbol = Nothing
            If Not mNonTerminals.TryGetValue(Name, Found) Then
                Found = New Symbol With {.Name = Name, .Kind = SymbolTypeEnum.NonTerminal, .Index = Symbols.Count}
                Symbols.Add(Found)
                mNonTerminals.Add(Name, Found)
            End If
            Return Found
        End Function

        ' ----------------------------------------------------------------------------------------
        ' Canonical LR(1) tables. An item is rule, dot and lookahead packed in one Long; the rule
        ' numbered Rules.Count is the added start rule  S' ::= <Start Symbol>.
        Private Function ItemKey(ByVal RuleIndex As Integer, ByVal Dot As Integer, ByVal Lookahead As Integer) As Long
            ' The rule sits in the high 32 bits, the dot in bits 16-31 and the lookahead in bits
            ' 0-15. Rule 2, dot 1, lookahead 5 gives 8590000133. Dots and symbol indexes must stay
            ' below 65536 or fields overlap.
            Return (CLng(RuleIndex) << 32) Or (CLng(Dot) << 16) Or CLng(Lookahead)
        End Function

        Private Function ItemSymbols(ByVal RuleIndex As Integer) As List(Of Symbol)
            ' The index Rules.Count stands for the added rule S' ::= <Start Symbol>. It is never
            ' stored in Rules and is the only rule whose completion means accept.
            If RuleIndex = Rules.Count Then Return New List(Of Symbol) From {StartSymbol}
            Return Rules(RuleIndex).Symbols
        End Function

        Private Sub TablesBuild()
            ' Every nonterminal that was named, the start symbol included, needs at least one
            ' rule.
            For Each S In mNonTerminals.Values
                If Not Rules.Exists(Function(R) R.Head Is S) Then Throw New FormatException("Grammar: <" & S.Name & "> has no rule")
            Next
            ' Which symbols derive the empty text, and which terminals each one can start with.
            Dim Nullable(Symbols.Count - 1) As Boolean
            ' The FIRST set of a terminal or EOF is the symbol itself; nonterminal sets start
            ' empty.
            Dim First(Symbols.Count - 1) As HashSet(Of Integer)
            For Each S In Symbols
                First(S.Index) = New HashSet(Of Integer)
                If S.Kind <> SymbolTypeEnum.NonTerminal Then First(S.Index).Add(S.Index)
            Next
            Dim Changed As Boolean = True
            ' Repeats until no FIRST set grows and no symbol newly becomes nullable. Each rule
            ' adds the FIRST sets of its symbols left to right and stops after the first one that
            ' is not nullable. For <A> ::= <B> x with <B> nullable, FIRST(A) takes FIRST(B) and x.
            Do While Changed
                Changed = False
                For Each R In Rules
                    Dim AllNullable As Boolean = True
                    For Each S In R.Symbols
                        Dim Before As Integer = First(R.Head.Index).Count
                        First(R.Head.Index).UnionWith(First(S.Index))
                        If First(R.Head.Index).Count <> Before Then Changed = True
                        If Not Nullable(S.Index) Then AllNullable = False : Exit For
                    Next
                    ' A rule with no symbols keeps AllNullable True, which makes its head
                    ' nullable.
                    If AllNullable And Not Nullable(R.Head.Index) Then Nullable(R.Head.Index) = True : Changed = True
                Next
            Loop
            ' Maps a head's index to its rule indexes, so Closure can expand a nonterminal after
            ' the dot.
            Dim RulesByHead As New Dictionary(Of Integer, List(Of Integer))
            For Each R In Rules
                If Not RulesByHead.ContainsKey(R.Head.Index) Then RulesByHead.Add(R.Head.Index, New List(Of Integer))
                RulesByHead(R.Head.Index).Add(R.Index)
            Next

            ' LR(1) closure. For an item with the dot before nonterminal B, each rule of B gets an
            ' item at dot 0 for each terminal in FIRST of what follows B. The HashSet removes
            ' duplicates, and the stack processes each new item once.
            Dim Closure = Function(Kernel As IEnumerable(Of Long)) As HashSet(Of Long)
                              Dim Items As New HashSet(Of Long)(Kernel)
                              Dim Work As New Stack(Of Long)(Items)
                              Do While Work.Count > 0
                                  Dim Item As Long = Work.Pop()
                                  Dim RuleIndex As Integer = CInt(Item >> 32)
                                  Dim Dot As Integer = CInt((Item >> 16) And &HFFFFL)
                                  Dim RuleSymbols = ItemSymbols(RuleIndex)
                                  If Dot >= RuleSymbols.Count OrElse RuleSymbols(Dot).Kind <> SymbolTypeEnum.NonTerminal Then Continue Do
                                  Dim Lookaheads As New HashSet(Of Integer)
                                  Dim RestNullable As Boolean = True
                                  For K As Integer = Dot + 1 To RuleSymbols.Count - 1
                                      Lookaheads.UnionWith(First(RuleSymbols(K).Index))
                                      If Not Nullable(RuleSymbols(K).Index) Then RestNullable = False : Exit For
                                  Next
                                  ' When everything after B can be empty, the item's own lookahead
                                  ' (its low 16 bits) passes on as well.
                                  If RestNullable Then Lookaheads.Add(CInt(Item And &HFFFFL))
                                  For Each P In RulesByHead(RuleSymbols(Dot).Index)
                                      For Each L In Lookaheads
                                          Dim NewItem As Long = ItemKey(P, 0, L)
                                          If Items.Add(NewItem) Then Work.Push(NewItem)
                                      Next
                                  Next
                              Loop
                              Return Items
                          End Function

            Dim States As New List(Of HashSet(Of Long))
            Dim StateByKernel As New Dictionary(Of String, Integer)
            ' The single start item is S' ::= . <Start Symbol> with lookahead EOF.
            Dim StartKernel As New List(Of Long) From {ItemKey(Rules.Count, 0, EofSymbol.Index)}
            States.Add(Closure(StartKernel))
            ' A state is known by its sorted, comma-joined kernel keys. Kernels that differ only
            ' in lookaheads become separate states, and none are merged.
            StateByKernel.Add(String.Join(",", StartKernel), 0)
            Dim StateIndex As Integer = 0
            ' States grows while it is walked. Actions and Gotos get their entries in state order,
            ' so Actions(i) and Gotos(i) belong to States(i).
            Do While StateIndex < States.Count
                Dim StateActions As New Dictionary(Of Integer, Integer)
                Dim StateGotos As New Dictionary(Of Integer, Integer)
                ' Sorted by symbol index, so new states are numbered the same way whatever order
                ' the HashSet returns items in.
                Dim Kernels As New SortedDictionary(Of Integer, List(Of Long))
                For Each Item In States(StateIndex)
                    Dim RuleIndex As Integer = CInt(Item >> 32)
                    Dim Dot As Integer = CInt((Item >> 16) And &HFFFFL)
                    Dim Lookahead As Integer = CInt(Item And &HFFFFL)
                    Dim RuleSymbols = ItemSymbols(RuleIndex)
                    If Dot < RuleSymbols.Count Then
                        If Not Kernels.ContainsKey(RuleSymbols(Dot).Index) Then Kernels.Add(RuleSymbols(Dot).Index, New List(Of Long))
                        ' Moving the dot past the symbol gives an item of the kernel of the state
                        ' reached on that symbol.
                        Kernels(RuleSymbols(Dot).Index).Add(ItemKey(RuleIndex, Dot + 1, Lookahead))
                    Else
                        ' A completed item reduces on its lookahead. The added start rule accepts
                        ' instead, on EOF.
                        ActionSet(StateActions, StateIndex, Lookahead, If(RuleIndex = Rules.Count, ACTION_ACCEPT, -RuleIndex - 1))
                    End If
                Next
                For Each Kernel In Kernels
                    ' Sorting makes the same item set always produce the same key.
                    Kernel.Value.Sort()
                    Dim Key As String = String.Join(",", Kernel.Value)
                    Dim Target As Integer
                    If Not StateByKernel.TryGetValue(Key, Target) Then
                        Target = States.Count
                        States.Add(Closure(Kernel.Value))
                        StateByKernel.Add(Key, Target)
                    End If
                    ' Moves on nonterminals go to Gotos; moves on terminals become shift actions.
                    If Symbols(Kernel.Key).Kind = SymbolTypeEnum.NonTerminal Then
                        StateGotos(Kernel.Key) = Target
                    Else
                        ActionSet(StateActions, StateIndex, Kernel.Key, Target)
                    End If
                Next
                Actions.Add(StateActions)
                Gotos.Add(StateGotos)
                StateIndex += 1
            Loop
        End Sub

        ''' <summary>
        ''' Two different actions for one terminal in one state are a shift/reduce or reduce/reduce
        ''' conflict, so the grammar must be LR(1). Setting the same action twice is accepted.
        ''' </summary>
        Private Sub ActionSet(ByVal StateActions As Dictionary(Of Integer, Integer), ByVal StateIndex As Integer, ByVal Terminal As Integer, ByVal Action As Integer)
            Dim Existing As Integer
            If StateActions.TryGetValue(Terminal, Existing) AndAlso Existing <> Action Then
                Throw New FormatException("Grammar: conflict in state " & StateIndex & " on " & Symbols(Terminal).Name)
            End If
            StateActions(Terminal) = Action
        End Sub
    End Class

    Partial Public Class Parser
        ''' <summary>
        ''' Passes objects both ways. After TokenRead or Reduction the caller puts its object here
        ''' before the next Parse. After Accept it holds the start symbol's object.
        ''' </summary>
        Public TokenSyntaxnode As Object
        Public TokenSymbol As Symbol
        ''' <summary>
        ''' TokenText holds the matched text, or on an error the offending text. TokenString equals
        ''' it on success.
        ''' </summary>
        Public TokenText As String = ""
        Public TokenString As String = ""
        ''' <summary>
        ''' The 1-based line and column of the token's start, taken after blanks and comments are
        ''' skipped.
        ''' </summary>
        Public TokenLineNumber As Integer
        Public TokenLinePosition As Integer
        ''' <summary>
        ''' Valid after Reduction. ReductionCount is the number of objects GetReductionSyntaxNode
        ''' serves, at indexes 0 to Count-1.
        ''' </summary>
        Public ReductionRule As Rule
        Public ReductionCount As Integer

        Private mGrammar As Grammar
        Private mSource As String
        ''' <summary>
        ''' mLineStart is the index of the current line's first character, from which the column is
        ''' worked out.
        ''' </summary>
        Private mPos As Integer = 0
        Private mLine As Integer = 1
        Private mLineStart As Integer = 0
        ' The LR stack: states, and beside each the object the caller gave for its symbol.
        Private mStates As New List(Of Integer) From {0}
        ''' <summary>
        ''' Parallel to mStates; the initial Nothing belongs to state 0.
        ''' </summary>
        Private mData As New List(Of Object) From {Nothing}
        ''' <summary>
        ''' The objects of the symbols popped by the last reduction, in rule order.
        ''' </summary>
        Private mReduced As New List(Of Object)
        ' The token read and not yet shifted; after TokenRead its object is the caller's
        ' TokenSyntaxnode on the next call, as is the reduced rule's object after Reduction.
        Private mTokenWaiting As Boolean = False
        ''' <summary>
        ''' Set when TokenRead was returned. The next Parse then copies TokenSyntaxnode into
        ''' mTokenData before the token is shifted.
        ''' </summary>
        Private mTokenReported As Boolean = False
        Private mTokenData As Object
        ''' <summary>
        ''' The goto state of the last reduction, pushed on the next call beside the caller's
        ''' object; -1 means none is pending.
        ''' </summary>
        Private mGotoPending As Integer = -1

        Public Sub New(ByVal source As String, ByVal grammar As Grammar)
            ' A Nothing source is read as empty text, so the first token is EOF.
            mSource = If(source, "")
            mGrammar = grammar
        End Sub

        ''' <summary>
        ''' Each call resumes where the last one stopped and runs until there is something to
        ''' report. It first pushes a pending goto, then takes the object for a token it has
        ''' reported.
        ''' </summary>
        Public Function Parse() As ParseMessageEnum
            If mGrammar Is Nothing Then Return ParseMessageEnum.NotLoadedError
            ' Whatever TokenSyntaxnode holds at this point becomes the reduced rule's object on
            ' the stack.
            If mGotoPending >= 0 Then
                mStates.Add(mGotoPending)
                mData.Add(TokenSyntaxnode)
                mGotoPending = -1
            End If
            If mTokenReported Then
                mTokenData = TokenSyntaxnode
                mTokenReported = False
            End If
            Do
                If Not mTokenWaiting Then
                    ' Lexical and comment errors come back here without advancing mPos.
                    Dim Message As ParseMessageEnum = TokenNext()
                    If Message <> ParseMessageEnum.Empty Then Return Message
                    mTokenWaiting = True
                    mTokenData = Nothing
                    ' EOF is never reported as TokenRead; it goes straight to the action lookup
                    ' with no object.
                    If TokenSymbol IsNot mGrammar.EofSymbol Then
                        mTokenReported = True
                        Return ParseMessageEnum.TokenRead
                    End If
                End If

                Dim Action As Integer
                ' The token stays waiting, so GetExpectedTokens reads the same top state that
                ' rejected it.
                If Not mGrammar.Actions(mStates(mStates.Count - 1)).TryGetValue(TokenSymbol.Index, Action) Then
                    Return ParseMessageEnum.SyntaxError
                End If
                If Action = Grammar.ACTION_ACCEPT Then
                    ' The accepting state is reached by the goto on the start symbol, so the top
                    ' object is the object the caller built for it.
                    TokenSyntaxnode = mData(mData.Count - 1)
                    Return ParseMessageEnum.Accept
                ElseIf Action >= 0 Then
                    ' A shift pushes the target state and the token's object, then clears the
                    ' waiting flag so the next loop reads a new token.
                    mStates.Add(Action)
                    mData.Add(mTokenData)
                    mTokenWaiting = False
                Else
                    ' The rule index is recovered from the action; for example, an action of -4
                    ' means rule 3.
                    ReductionRule = mGrammar.Rules(-Action - 1)
                    ReductionCount = ReductionRule.Symbols.Count
                    ' Keep is the stack length after popping. With 5 states and a 2-symbol rule,
                    ' Keep is 3, entries 3 and 4 are popped, and the goto comes from the state at
                    ' index 2. An empty rule pops nothing.
                    Dim Keep As Integer = mStates.Count - ReductionCount
                    mReduced = mData.GetRange(Keep, ReductionCount)
                    mStates.RemoveRange(Keep, ReductionCount)
                    mData.RemoveRange(Keep, ReductionCount)
                    ' The goto is stored in mGotoPending rather than pushed, so the caller's
                    ' object for the rule can go beside it. The lookahead token stays waiting and
                    ' may cause further reductions on later calls.
                    If Not mGrammar.Gotos(mStates(Keep - 1)).TryGetValue(ReductionRule.Head.Index, mGotoPending) Then
                        Return ParseMessageEnum.InternalError
                    End If
                    Return ParseMessageEnum.Reduction
                End If
            Loop
        End Function

        ''' <summary>The terminals the parser could take where it stopped.</summary>
        Public Function GetExpectedTokens() As System.Collections.Generic.List(Of Symbol)
            ' The keys of the top state's actions. They include EOF when the text could end here.
            Dim Expected As New List(Of Symbol)
            For Each Terminal In mGrammar.Actions(mStates(mStates.Count - 1)).Keys
                Expected.Add(mGrammar.Symbols(Terminal))
            Next
            Return Expected
        End Function

        ''' <summary>The object of the index-th symbol of the rule just reduced.</summary>
        Public Function GetReductionSyntaxNode(ByVal index As Integer) As Object
            ' The index is 0-based in rule order. Results are valid only until the next reduction
            ' replaces mReduced.
            Return mReduced(index)
        End Function

        ' Reads the next token after blanks and comments: the longest match of any terminal,
        ' a terminal matched as written before a pattern of the same length.
        Private Function TokenNext() As ParseMessageEnum
            ' An empty parameter value turns that kind of comment off.
            Dim CommentStart As String = ParameterGet("Comment Start")
            Dim CommentEnd As String = ParameterGet("Comment End")
            Dim CommentLine As String = ParameterGet("Comment Line")
            Do
                ' The outer loop alternates between skipping blanks and skipping a comment until
                ' neither starts at mPos.
                Do While mPos < mSource.Length AndAlso Char.IsWhiteSpace(mSource(mPos))
                    Advance(1)
                Loop
                If CommentStart <> "" AndAlso String.CompareOrdinal(mSource, mPos, CommentStart, 0, CommentStart.Length) = 0 Then
                    ' The search for the end mark starts after the start mark, and the first end
                    ' mark closes the comment; there is no nesting.
                    Dim Close As Integer = mSource.IndexOf(CommentEnd, mPos + CommentStart.Length, StringComparison.Ordinal)
                    ' An unclosed block comment makes TokenText hold the rest of the text.
                    If Close < 0 Then
                        TokenText = mSource.Substring(mPos)
                        Return ParseMessageEnum.CommentError
                    End If
                    Advance(Close + CommentEnd.Length - mPos)
                ElseIf CommentLine <> "" AndAlso String.CompareOrdinal(mSource, mPos, CommentLine, 0, CommentLine.Length) = 0 Then
                    ' The scan stops before the LF, which the blank-skipping loop then consumes so
                    ' the line count moves on.
                    Do While mPos < mSource.Length AndAlso mSource(mPos) <> vbLf
                        Advance(1)
                    Loop
                Else
                    Exit Do
                End If
            Loop
            TokenLineNumber = mLine
            TokenLinePosition = mPos - mLineStart + 1
            ' At the end of the text the token is EOF and Empty is returned, so Parse handles it
            ' like any other token.
            If mPos >= mSource.Length Then
                TokenSymbol = mGrammar.EofSymbol
                TokenText = ""
                TokenString = ""
                Return ParseMessageEnum.Empty
            End If

            ' The longest match wins, with terminals tried in Symbols order. Between patterns, and
            ' between written terminals, the first of a given length stays. A written terminal
            ' beats a pattern of equal length: SELECT as written beats an Id pattern on "SELECT",
            ' but Id wins on "SELECTED".
            Dim Best As Symbol = Nothing
            Dim BestLength As Integer = 0
            For Each S In mGrammar.Symbols
                If S.Kind <> SymbolTypeEnum.Terminal Then Continue For
                Dim Length As Integer = 0
                If S.Pattern Is Nothing Then
                    ' The length check keeps the comparison inside the text. Case is ignored
                    ' unless CaseSensitive, using the invariant culture.
                    If mPos + S.Name.Length <= mSource.Length AndAlso String.Compare(mSource, mPos, S.Name, 0, S.Name.Length, Not mGrammar.CaseSensitive, Globalization.CultureInfo.InvariantCulture) = 0 Then
                        Length = S.Name.Length
                    End If
                    ' A positive Length equal to BestLength implies Best was already set.
                    If Length > BestLength OrElse (Length > 0 AndAlso Length = BestLength AndAlso Best.Pattern IsNot Nothing) Then
                        Best = S : BestLength = Length
                    End If
                Else
                    ' Because of \G the match must begin at mPos. A zero-length match leaves
                    ' Length at 0, so it is ignored.
                    Dim Found As Match = S.Pattern.Match(mSource, mPos)
                    If Found.Success Then Length = Found.Length
                    If Length > BestLength Then Best = S : BestLength = Length
                End If
            Next
            ' When no terminal matches, TokenText is the single character at mPos.
            If Best Is Nothing Then
                TokenText = mSource.Substring(mPos, 1)
                Return ParseMessageEnum.LexicalError
            End If
            TokenSymbol = Best
            TokenText = mSource.Substring(mPos, BestLength)
            TokenString = TokenText
            ' Advance is used so that the line and column counters follow the consumed text.
            Advance(BestLength)
            Return ParseMessageEnum.Empty
        End Function

        ''' <summary>
        ''' Each LF passed starts a new line at the next index. Count must not run past the end of
        ''' the text.
        ''' </summary>
        Private Sub Advance(ByVal Count As Integer)
            For I As Integer = 1 To Count
                If mSource(mPos) = vbLf Then
                    mLine += 1
                    mLineStart = mPos + 1
                End If
                mPos += 1
            Next
        End Sub

        ''' <summary>
        ''' A parameter that is not defined reads as "".
        ''' </summary>
        Private Function ParameterGet(ByVal Name As String) As String
            Dim Value As String = Nothing
            If mGrammar.Parameters.TryGetValue(Name, Value) Then Return Value
            Return ""
        End Function
    End Class

End Namespace

Imports System.Text.RegularExpressions
Imports System.Text

''' <summary>
''' Contains all the code responsible for parsing VbScript code and converting it to .Net code.  Emits Visual Basic code (for now)
''' </summary>
Friend Class csVbScriptParser
    Inherits Object
    Private Const RESERVED_WORDS_RESOURCE_NAME As String = "AlchemyVbScriptReservedWords.txt"

    Private _FunctionsAndProcedures As New ArrayList
    Private _ReservedWords As New Hashtable
    Private _Strings As New Hashtable   'Holds all the string constants found in an application

#Region "Regular Expression Callbacks"
    ''' <summary>
    ''' A callback function for Regular Expression substitution
    ''' </summary>
    ''' <param name="m">The match</param>
    Private Function ReplaceTokenDelegate(ByVal m As Match) As String
        Dim i As Integer = CInt(m.Groups("N").Value)
        Return _Strings.Item(i)
    End Function

    Private Function ADOFieldGroomDelegate(ByVal m As Match) As String
        Return m.ToString & ".Value"
    End Function
#End Region 'Regular expression callbacks

    ''' <summary>
    ''' Converts VbScript code to VB.Net code
    ''' </summary>
    ''' <param name="VbScriptTemplate">The template that the converted code is put into</param>
    ''' <param name="VbScriptBuffer">The code to convert</param>
    ''' <param name="DefineSection">The code for the define section of the template</param>
    ''' <returns>VB.Net code</returns>
    ''' <remarks>
    ''' This is the primary source code generation method for this class.  Call this to convert VbScript code to VB.Net
    ''' </remarks>
    Public Function Convert2DotNet(ByVal VbScriptTemplate As String, ByVal VbScriptBuffer As String, ByVal DefineSection As String) As String
        Dim buffer As String = ""   'Final output read buffer
        Dim CRLF As String = vbCrLf
        Dim FuncOrSubText As String = ""
        Dim GroomedFuncSubs As String = ""

        ' BracketizeSubCalls, called from Groom, looks words up in this table, so it must be
        ' filled before grooming.
        LoadReservedWords()
        ' Procedures kept from an earlier call on this instance are dropped.
        _FunctionsAndProcedures.Clear()

        'Groom the raw VbScript
        buffer = Groom(VbScriptBuffer)

        'Extract any functions and/or sub-routines that do not belong to the agent class
        buffer = ExtractFunctionsAndSubs(buffer)

        'Finally, put the agent code into the template
        buffer = VbScriptTemplate.Replace("'{insert_main_vbscript}", DeTokenizeStringConstants(buffer))
        ' A placeholder that is not replaced stays in the output, where its leading apostrophe
        ' makes it a comment line.
        If DefineSection <> "" Then buffer = Replace(buffer, "'{insert_define_section}", DeTokenizeStringConstants(DefineSection))

        ' Each procedure is preceded by a line break.
        For Each FuncOrSubText In _FunctionsAndProcedures
            GroomedFuncSubs &= CRLF & FuncOrSubText
            CRLF = vbCrLf
        Next FuncOrSubText

        ' Tokens are restored only after procedures are extracted, so the extraction pattern never
        ' matches text inside string literals.
        If GroomedFuncSubs.Length > 0 Then buffer = buffer.Replace("'{insert_func_and_proc_vbscript}", DeTokenizeStringConstants(GroomedFuncSubs))

        'If the agent makes any reference to the createobject function,
        'change this to 'new object'
        Dim CreateObjectClausePos As Integer = InStr(buffer.ToUpper, "CREATEOBJECT(")
        If CreateObjectClausePos = 0 Then GoTo Leave_Convert2DotNet
        Dim Ter As Integer = InStr(CreateObjectClausePos + 1, buffer, ")")
        If Ter > CreateObjectClausePos Then
            Dim sub_call As String = Mid(buffer, CreateObjectClausePos, Ter - CreateObjectClausePos + 1)
            buffer = buffer.Replace(sub_call, "New Object")
        End If

        Return buffer

Leave_Convert2DotNet:
        Return buffer
    End Function

    ''' <summary>
    ''' Loads all reserved words into memory
    ''' </summary>
    ''' <remarks>
    ''' One of the grooming steps that this class does involves 'bracketizing' subroutine calls.
    ''' VbScript allows for subroutine calls to get by without any sort of marker.  VB.Net does not.
    ''' Subroutine calls, in VB.Net, need to be bracketed, either by parenthesis or square brackets.
    ''' The problem is that sometimes we can inadvertantly wind up surrounding a VB.Net reserved word in
    ''' brackets.  This method solves that problem.  It reads in all VB.Net reserved words so that we can
    ''' check if a group of characters is a reserved word or not.
    ''' </remarks>
    Private Sub LoadReservedWords()
        Dim IncomingString As String
        Dim CurrentWord As String
        Dim asm As Reflection.Assembly
        Dim ResourceName As String
        Dim st As System.IO.Stream
        Dim tr As System.IO.TextReader
        Dim data() As Byte

        asm = Reflection.Assembly.GetExecutingAssembly()

        ResourceName = asm.GetName.Name & "." & RESERVED_WORDS_RESOURCE_NAME
        ' GetManifestResourceStream returns Nothing when no resource has this name, and st.Length
        ' then throws.
        st = asm.GetManifestResourceStream(ResourceName)

        ReDim data(st.Length * 2)
        st.Read(data, 0, st.Length)
        ' With a single-byte Default encoding, each byte becomes one character, so Substring cuts
        ' off the extra zero bytes. Words are lower-cased to match the ToLower lookup in
        ' BracketizeSubCalls.
        IncomingString = System.Text.Encoding.Default.GetString(data).Substring(0, st.Length).ToLower
        tr = New System.IO.StringReader(IncomingString)
        Do
            CurrentWord = tr.ReadLine
            If CurrentWord Is Nothing Then Exit Do
            ' Assigning through the indexer keeps a single entry for a word that is loaded again.
            _ReservedWords(CurrentWord.Trim) = CurrentWord.Trim
        Loop
        st.Close()
        tr.Close()
    End Sub

    ''' <summary>
    ''' Removes subs and functions from the code and puts them into a collection for later re-implementation.
    ''' </summary>
    ''' <param name="code">The code to be modified</param>
    ''' <returns>Code with subs and functions removed</returns>
    Private Function ExtractFunctionsAndSubs(ByVal code As String) As String
        ' The pattern is lazy and Singleline, so each match runs from a "function" or "sub" to the
        ' nearest "end function" or "end sub", leaving agent code between procedures in place.
        Dim SubOrFuncPattern As String = "(function|sub)\s(.*?)end (function|sub)" 'Makes match PatternOptions.Singleline critical
        Dim FuncOrSub As Match
        Dim buffer As String = code

        Dim rx As New Regex(SubOrFuncPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        FuncOrSub = rx.Match(buffer)
        Do While FuncOrSub.Success  'Extract the functions and subs, and put them in a collection
            _FunctionsAndProcedures.Add(FuncOrSub.Value)
            FuncOrSub = FuncOrSub.NextMatch
        Loop
        ' The same pattern and options are used as above, so the text removed is exactly the text
        ' stored.
        buffer = Regex.Replace(buffer, SubOrFuncPattern, "", RegexOptions.IgnoreCase Or RegexOptions.Singleline).Trim

        Return buffer
    End Function


    ''' <summary>
    ''' Replaces the token ID's for string constants with the original, VbScript code
    ''' </summary>
    ''' <param name="code">The code to restore</param>
    Private Function DeTokenizeStringConstants(ByVal code As String) As String
        ' The \s* around "=" is required: PreliminaryGroom spaces out every "=" after tokenizing,
        ' so "StringTokenIs=5" reaches this point as "StringTokenIs = 5".
        Dim TokenPattern As String = "StringTokenIs\s*=\s*(?<N>(\d+))"
        Dim DeTokenizer As New MatchEvaluator(AddressOf ReplaceTokenDelegate)
        Dim rx As New Regex(TokenPattern, RegexOptions.IgnoreCase)
        Dim buffer As String

        buffer = rx.Replace(code, DeTokenizer)

        Return buffer
    End Function

    ''' <summary>
    ''' Replaces strings in the code with tokens.  This allows for a more efficient tokenizing.
    ''' </summary>
    ''' <param name="code">The code to be tokenized</param>
    ''' <remarks>
    ''' Strings are delimited in VbScript by quotes.  In this level of parsing, we have to account for
    ''' empty strings (""), and string constants that are surrounded by quotes ("""stringconstant""")
    ''' </remarks>
    Private Function TokenizeStringConstants(ByVal code As String) As String
        ' Static keeps the counter across calls on this instance, and _Strings keeps its entries
        ' too, so a key is never added twice.
        Static StringCount As Integer   'Numbers the string constants
        Dim loc1, loc2 As Integer
        Dim ExtractedString As String
        Dim buffer As String = code

        'Don't tokenize whats already been tokenized!
        While True
            loc1 = InStr(buffer, Chr(34))   'Look for the first quote mark
            If loc1 = 0 Then GoTo Exit_TokenizeStringConstants

            loc2 = InStr(loc1 + 1, buffer, Chr(34))
            ' An unpaired quote ends tokenizing, and the rest of the code is left as it is.
            If loc2 = 0 Then GoTo Exit_TokenizeStringConstants

            ' A closing quote at the very end leaves no room to look for doubled quotes.
            If loc2 >= (buffer.Length) Then GoTo EvalToken
            'Check for string constants that are surrounded by quotes ("""")
            Select Case Mid(buffer, loc2 + 1, 2)
                Case """"""
                    Dim count As Integer = 0
                    Do While Mid(buffer, loc2 + 1, 2) = Chr(34) & Chr(34) And count <= 30
                        loc2 = loc2 + 1
                        count += 1
                        If loc2 >= buffer.Length Then Exit Do
                    Loop
                    loc2 = InStr(loc2 + 1, buffer, Chr(34))
                    If loc2 = 0 Then GoTo Exit_TokenizeStringConstants
            End Select
EvalToken:
            ExtractedString = Mid(buffer, loc1, loc2 - loc1 + 1) 'Extract the string constant from the buffer
            StringCount += 1
            _Strings.Add(StringCount, ExtractedString)
            ' Only the first occurrence is replaced, and it sits at loc1 because every earlier
            ' literal is already a token without quotes. The token holds no quote, so the next
            ' pass moves on to the next literal.
            buffer = Replace(buffer, ExtractedString, "StringTokenIs=" & StringCount.ToString, 1, 1)
        End While

Exit_TokenizeStringConstants:
        Return buffer
    End Function

    ''' <summary>
    ''' Corrects problems with particular lines of VbScript code
    ''' </summary>
    ''' <param name="code">The code to check</param>
    ''' <remarks>
    ''' A bug has been reported where Alchemy Agora's ADO execute statement seems not to be executing at
    ''' all on Windows Vista and possibly other systems.  To get around this issue, we will add the 'value'
    ''' keyword to any line of code where the Fields collection is consulted.  We may want to do similar
    ''' checks on other pieces of code to address a variety of issues.
    ''' </remarks>
    Private Function LineCheck(ByVal code As String) As String
        Dim pattern As String 'Look for .fields collection being referenced
        Dim rx As Regex
        Dim buffer As String = NormaliseSpaces(code)
        Dim p As New MatchEvaluator(AddressOf ADOFieldGroomDelegate)

        'Groom out the SET keyword
        pattern = "^\s*set(?=\s)"
        ' Without the leading Set, an object assignment reads as a plain assignment in the output.
        buffer = Regex.Replace(buffer, pattern, "", RegexOptions.IgnoreCase)

        ' The index is either digits or a string token, because tokens are still in place at this
        ' stage. The lookahead needs one more character that is not ".", so "rs.Fields(2) = x"
        ' becomes "rs.Fields(2).Value = x", while ".Fields(2).Value" and a Fields call at the very
        ' end of a line stay unchanged.
        pattern = "\.Fields\((?<N>(\d+|(StringTokenIs\s*=\s*(?<N>(\d+)))))\)(?=([^.]))"
        rx = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.ECMAScript)
        buffer = rx.Replace(buffer, p)

        buffer = BracketizeSubCalls(buffer)

        Return buffer
    End Function

    ''' <summary>
    ''' Encloses subcalls within circular brackets (necessary for .Net Code to compile)
    ''' </summary>
    ''' <param name="code">The code to double-check</param>
    ''' <remarks>
    ''' In VBScript, subs are not tied to an object (i.e. called).  They are always referred to as
    ''' 'calls'.  This means that the programmer can work around a circular brackets strategy for
    ''' enclosing function parameters.  In .Net (and thus our code), we have to.  Therefore, we need
    ''' to first auto-detect subcalls, then wrapping the parameters of that function with circular
    ''' brackets (also known as parenthesis - all 3 refer to the same symbols: ())
    ''' </remarks>
    Private Function BracketizeSubCalls(ByVal code As String) As String
        Dim buffer As String = code.Trim
        ' NormaliseSpaces has already collapsed whitespace, so words are separated by exactly one
        ' space.
        Dim Words As String() = buffer.Split(New Char() {CChar(" ")})
        Dim ResultBuffer As String = code.Trim

        'If there is only one word in the line, then the line is left as it is.
        If UBound(Words) = 0 Then GoTo Exit_Bracketize_Subcalls

        'If the second word is an assignment operator, then assume that the first word is a variable.
        'Reserved words are not bracketized either.
        If Words(1) = "=" Or Me._ReservedWords.Contains(Words(0).ToLower) Then
            GoTo Exit_Bracketize_Subcalls
        Else
            'Make sure that the result buffer isn't already 'bracketized', add brackets to the end of the first word,
            'and replace it in the result buffer.
            If Words(0).Contains("(") = False Then ResultBuffer = Words(0) & "(" & ResultBuffer.Substring(Words(0).Length) & ")"
        End If

Exit_Bracketize_Subcalls:
        Return ResultBuffer

    End Function

    ''' <summary>
    ''' Does a quick groom on VbScript code prior to more complex grooming is to happen.
    ''' </summary>
    ''' <param name="code">The code to groom</param>
    ''' <returns>Code ready to be consumed by the parser</returns>
    ''' <remarks>
    ''' Grooming is necessary as VbScript does not need to be 'sanitized'.  This allows the programmer to
    ''' cramp whatever he wishes into a single line (i.e. lots of 'style' dependent syntax).  We have to
    ''' re-conform this syntax as .Net has a more 'assembly-line' dependency.
    ''' </remarks>
    Private Function PreliminaryGroom(ByVal code As String) As String
        Dim buffer As String


        ' Strings are tokenized first so that colons, apostrophes and operator characters inside
        ' literals are not split, stripped or spaced by the replacements that follow.
        buffer = TokenizeStringConstants(code)

        buffer = EliminateComments(buffer)
        ' Continued lines are joined and single-line Ifs expanded first, so that statements after
        ' a colon in the Then part stay inside the block.
        buffer = buffer.Replace("_" & vbCrLf, "")
        buffer = ReplaceUnaryIfStatements(buffer)
        'Put statements separated by colons on lines of their own.
        buffer = buffer.Replace(":", vbCrLf)
        buffer = buffer.Replace("=", " = ")
        buffer = buffer.Replace("+", " + ")

        'Ensure mathematical operations are seeded by a space.  This is so
        'we can regex single variables (or numbers) that make up a single
        'line
        buffer = buffer.Replace("-", " - ")
        buffer = buffer.Replace("/", " / ")
        buffer = buffer.Replace("\", " \ ")

        buffer = buffer.Replace("<", " < ")
        buffer = buffer.Replace(">", " > ")
        ' The two replacements above turn "a<>b" into "a <  > b". This puts the operator back
        ' together as "a  <>  b".
        buffer = buffer.Replace("<  >", " <> ")

        'If this operator is used at the end of a line of code, then the pair of continuation characters
        'should be filtered out.
        buffer = buffer.Replace("_" & vbCrLf, "")

        buffer = ReplaceUnaryIfStatements(buffer)

        Return buffer
    End Function

    ''' <summary>
    ''' Replaces 'unary' if statements (no blocking) with block-pair if statements
    ''' </summary>
    ''' <param name="code">The code to retro-fit</param>
    ''' <returns>Code with block pair if statements</returns>
    Private Function ReplaceUnaryIfStatements(ByVal code As String) As String
        Dim output As New StringBuilder
        Dim wr As System.IO.TextWriter = New System.IO.StringWriter(output)
        Dim sr As System.IO.TextReader = New System.IO.StringReader(code)
        Dim curLine, pattern As String
        Dim ifStatement As Match
        Dim rx As Regex

        Do
            curLine = sr.ReadLine
            If curLine Is Nothing Then Exit Do
            curLine = curLine.Trim
            ' A line ending in "Then" has no EXP2, so block Ifs pass through unchanged. "If x = 1
            ' Then y = 2" becomes three lines: the If, the statement and End If.
            pattern = "^\s*If\s+(?<EXP1>(.+))(\s+Then\s+)(?<EXP2>((.)+))$"
            rx = New Regex(pattern, RegexOptions.IgnoreCase)
            ifStatement = rx.Match(curLine)
            If ifStatement.Success Then
                wr.WriteLine("If " & ifStatement.Groups("EXP1").Value & " Then" _
                    )
                Dim Branches As String() = New Regex("\s+Else\s+", RegexOptions.IgnoreCase).Split(ifStatement.Groups("EXP2").Value, 2)
                wr.WriteLine(Branches(0))
                If Branches.Length > 1 Then
                    wr.WriteLine("Else")
                    wr.WriteLine(Branches(1))
                End If

                wr.WriteLine("End If")
            Else
                wr.WriteLine(curLine)
            End If
        Loop

        sr.Close()
        wr.Close()

        Return output.ToString
    End Function

    ''' <summary>
    ''' Removes comments from VB Script code
    ''' </summary>
    ''' <param name="code">Code to be 'cleaned'</param>
    ''' <returns>Code with comments removed</returns>
    ''' <remarks>
    ''' Eliminating comments is important, as we merely want to run this code, not keep a copy of it.
    ''' Eliminating comments also aids in code grooming.  Say for example, we find our 'set' keyword
    ''' in a comment, then try to make a line consisting of a single variable name to be an expression.
    ''' </remarks>
    Private Function EliminateComments(ByVal code As String) As String
        Dim output As New StringBuilder
        Dim wr As System.IO.TextWriter = New System.IO.StringWriter(output)
        Dim sr As System.IO.TextReader
        Dim curLine As String
        Dim buffer As String

        'Move every comment marker to the start of a line of its own, so that the comment
        'can be skipped below.
        buffer = code.Replace("'", vbCrLf & "'")

        sr = New System.IO.StringReader(buffer)
        Do
            curLine = sr.ReadLine
            If curLine Is Nothing Then Exit Do
            curLine = curLine.Trim

            Select Case True
                ' Lines shorter than two characters are dropped, including blank lines.
                Case Len(curLine) < 2
                    'Do Nothing
                Case curLine.Substring(0, 2) = "/*"
                Case curLine.Substring(0, 1) = "*"
                Case curLine.Substring(0, 1) = "'"
                Case Else
                    wr.WriteLine(curLine)
            End Select
        Loop

        sr.Close()
        wr.Close()

        Return output.ToString
    End Function

    Private Function NormaliseSpaces(ByVal code As String) As String
        ' Remove repeating spaces
        Return Regex.Replace(code, "\s+", " ", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Groom VbScript code that's still 'raw'
    ''' </summary>
    ''' <param name="code">Code to groom</param>
    ''' <returns>Code ready to tokenize</returns>
    ''' <remarks>
    ''' Although tokenizing could work without grooming it, we're multiplying the number of tokens hashed
    ''' and this could hinder performance.  This level of grooming increases performance overall.
    ''' </remarks>
    Private Function Groom(ByVal code As String) As String
        Dim output As New StringBuilder
        Dim wr As System.IO.TextWriter = New System.IO.StringWriter(output)
        Dim sr As System.IO.TextReader
        Dim curLine As String
        Dim buffer As String

        'Begin by tokenizing strings, removing comments and splitting up statements.
        buffer = PreliminaryGroom(code)

        sr = New System.IO.StringReader(buffer)

        'Check every line on its own.
        curLine = sr.ReadLine
        Do While Not curLine Is Nothing
            wr.WriteLine(LineCheck(curLine))
            curLine = sr.ReadLine
        Loop

        sr.Close()
        wr.Close()
        buffer = output.ToString

        Return buffer

    End Function

End Class

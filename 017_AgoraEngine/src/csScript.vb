''' <summary>
''' Reads, searches and edits text buffers made of "Code=Value" lines ended by CRLF, keeping a stack
''' of open buffers so that reads can nest. It also keeps a second stack for walking the lines of a
''' plain block and the delimited fields of one line. Start pushes a buffer and reads its first
''' line, MoveNext reads the next one, and EOF pops the buffer once the end is reached, so a loop
''' left early must call Finish or Pop. The Find methods move the top buffer to a matching line and
''' can then delete, change or insert a line there, editing the stored text in place. Add2 tags each
''' code with a ":n" type number so that reading can turn the value back into that type. Messages
''' appear only when EngineBase.ec.SilentRunning is False, so Initialize must run first.
''' </summary>
<System.Runtime.InteropServices.ProgId("RenverexScript_NET.csScript")> Public Class csScript

    ''' <summary>
    ''' Engine set by Initialize; read for ec.SilentRunning before every message box and for
    ''' ValDouble, ValCurrency and LE_DATE_IS_NULL when typed values are parsed.
    ''' </summary>
    Private EngineBase As csEngineBase

    'Do not remove must stay the first public class in here
    '   so the Help Template has the correct version!
    Public Enum LS_SCRIPT
        ''' <summary>
        ''' Operations the Find methods apply to a line they have found; FOR_DATA only positions on
        ''' it. FOR_SAME_POSITION_INSERT matches no branch in the Find methods, so it acts like
        ''' FOR_DATA there, and AtSamePosition rejects it with a message.
        ''' </summary>
        FOR_DATA = 0
        FOR_INSERT = 1
        FOR_SAME_POSITION_INSERT = 2
        FOR_DELETE = 3
        FOR_CHANGE = 4
    End Enum

    ''' <summary>
    ''' One entry of the block stack. BlockBuffer, BlockPos and BlockData walk the lines of a block,
    ''' while BufferLine, FieldPos, FieldData and Delimter walk the fields of one line in the same
    ''' entry. BlockPos is 0 before the first read and otherwise a 1-based index; FieldEof holds -1
    ''' at the end and 0 otherwise.
    ''' </summary>
    Friend Structure RENVEREX_SCRIPT_BLOCK_ITEM_STRUCT
        Public BlockBuffer As String
        Public BlockData As String
        Public BlockPos As Integer
        Public BlockEof As Boolean
        Public BufferLine As String
        Public FieldPos As Integer
        Public FieldEof As Short
        Public FieldData As String
        Public Delimter As String
    End Structure
    ''' <summary>
    ''' Stack header: Count is the top index (0 means empty and slot 0 is never filled), Max is the
    ''' highest allocated index, and StackWarningDone turns -1 once the depth-over-10 warning has
    ''' been shown, so that warning appears once per instance.
    ''' </summary>
    Friend Structure RENVEREX_SCRIPT_BLOCK_STRUCT
        Public StackWarningDone As Short
        Public Count As Short
        Public Max As Short
        Public Item() As RENVEREX_SCRIPT_BLOCK_ITEM_STRUCT
    End Structure
    ''' <summary>
    ''' Stack of buffers opened by Start; every reader and editor below works on Item(Count).
    ''' </summary>
    Private lscript As RENVEREX_SCRIPT_STRUCT
    ''' <summary>
    ''' Read state of one buffer. Position is the 1-based index where the next ScriptTransfer
    ''' starts; DeletePosition is set by ScriptFind to the line break before a match, or 1 at the
    ''' buffer start. Code keeps any ':n' type suffix, Data holds the text after '=', and DataType
    ''' holds the VariantType number of Value. UseDataTypeFormat is -1 when Start asked for the
    ''' typed format, which then decides how inserted and changed lines are written.
    ''' </summary>
    Friend Structure RENVEREX_SCRIPT_ITEM_STRUCT
        Public UseDataTypeFormat As Short
        Public Buffer As String
        Public EOF As Boolean
        Public DeletePosition As Integer
        Public Position As Integer
        Public Text As String
        Public Code As String
        Public Data As String
        Public DataType As Short
        Public Value As Object
    End Structure
    Friend Structure RENVEREX_SCRIPT_STRUCT
        Public StackWarningDone As Short
        Public Count As Short
        Public Max As Short
        Public Item() As RENVEREX_SCRIPT_ITEM_STRUCT
    End Structure
    ''' <summary>
    ''' Stack used by BlockFind; LineFieldsFind writes into its current top entry instead of
    ''' pushing, so it needs a BlockFind that is still open.
    ''' </summary>
    Private curparm As RENVEREX_SCRIPT_BLOCK_STRUCT

    ''' <summary>
    ''' Must run before any member that can show a message or parse a typed value, since those go
    ''' through EngineBase.
    ''' </summary>
    Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
        EngineBase = pEngineBase
    End Sub

    ''' <summary>
    ''' Appends one untyped line, 'Code=Value' plus CRLF, to Buffer; see ScriptAdd.
    ''' </summary>
    Sub Add(ByRef Buffer As String, ByRef Code As String, ByRef Value As Object)
        Call ScriptAdd(Buffer, Code, Value)
    End Sub
    ''' <summary>
    ''' Appends one typed line, 'Code:n=Value' plus CRLF, where n is the value's VariantType number;
    ''' see ScriptAdd2.
    ''' </summary>
    Sub Add2(ByRef Buffer As String, ByRef Code As String, ByRef Value As Object)
        Call ScriptAdd2(Buffer, Code, Value)
    End Sub
    ''' <summary>
    ''' Same as Add2 for callers that pass untyped arguments; Code is converted with CStr.
    ''' </summary>
    Sub AddVbScript(ByRef Buffer As Object, ByRef Code As Object, ByRef Value As Object)
        Call ScriptAdd2(Buffer, CStr(Code), Value)
    End Sub
    ''' <summary>
    ''' Turns a multi-line buffer into a single line. Existing ^, ~ and | are first escaped as
    ''' {!&gt;1}, {!&gt;2} and {!&gt;3}, then CRLF, LF and CR become ^, ~ and |. CRLF must be
    ''' replaced before the lone LF and CR, or each pair would become two markers. Example: 'A=1'
    ''' &amp; vbCrLf becomes 'A=1^'.
    ''' </summary>
    Sub BufferRemoveLfCr(ByRef Buffer As String)
        'Unix perfix is a LF Marker ~ 
        If InStr(Buffer, "^") <> 0 Then
            Buffer = Replace(Buffer, "^", "{!>1}")
        End If
        If InStr(Buffer, "~") <> 0 Then
            Buffer = Replace(Buffer, "~", "{!>2}")
        End If
        If InStr(Buffer, "|") <> 0 Then
            Buffer = Replace(Buffer, "|", "{!>3}")
        End If
        Buffer = Replace(Buffer, vbCrLf, "^")
        Buffer = Replace(Buffer, vbLf, "~")
        Buffer = Replace(Buffer, vbCr, "|")
    End Sub
    ''' <summary>
    ''' Undoes BufferRemoveLfCr, but only when the last character is one of the three markers. Any
    ''' buffer built by Add or Add2 meets this, since each line ends with CRLF; other buffers,
    ''' escape sequences included, are left untouched.
    ''' </summary>
    Sub BufferRestoreLfCr(ByRef Buffer As String)
        Select Case Right$(Buffer, 1)
            Case "^", "~", "|"
                Buffer = Replace(Buffer, "^", vbCrLf)
                Buffer = Replace(Buffer, "~", vbLf)
                Buffer = Replace(Buffer, "|", vbCr)
                ' Escapes are restored after the markers so that literal ^, ~ and | do not turn
                ' into line breaks.
                If InStr(Buffer, "{!>") <> 0 Then
                    Buffer = Replace(Buffer, "{!>1}", "^")
                    Buffer = Replace(Buffer, "{!>2}", "~")
                    Buffer = Replace(Buffer, "{!>3}", "|")
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Pushes Buffer and reads its first line; the returned number is the stack index that Pop
    ''' expects. Pass True to make inserts and changes in this buffer use the typed format.
    ''' </summary>
    Function Start(ByRef Buffer As String, Optional ByRef UseDataTypeFormat As Boolean = False) As Short
        Start = ScriptStart(Buffer, UseDataTypeFormat)
    End Function
    ''' <summary>
    ''' Reads the next line of the top buffer into Text, Code, Data and Value.
    ''' </summary>
    Sub MoveNext()
        ScriptTransfer()
    End Sub
    ''' <summary>
    ''' Pops the top buffer without clearing its text; needed when a read loop is left before EOF
    ''' has popped it. Underflow is clamped to 0 after a message.
    ''' </summary>
    Sub Finish()
        lscript.Count = lscript.Count - 1
        If lscript.Count < 0 Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript.Finish Stack poped below 0. Check nesting and exit for oScript loops", MsgBoxStyle.Critical)
            End If
            lscript.Count = 0
        End If
    End Sub
    ''' <summary>
    ''' Pops the top block entry; needed when a BlockEof loop is left early. Underflow is clamped to
    ''' 0.
    ''' </summary>
    Sub BlockFinish()
        curparm.Count = curparm.Count - 1
        If curparm.Count < 0 Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript.BlockFinish Stack poped below 0. Check nesting and exit for oScript loops", MsgBoxStyle.Critical)
            End If
            curparm.Count = 0
        End If
    End Sub
    ''' <summary>
    ''' Pops exactly one entry, and only when ScriptID lies between 1 and the current depth. It does
    ''' not pop down to ScriptID, and out-of-range IDs are ignored without a message.
    ''' </summary>
    Sub Pop(ByRef ScriptID As Short)
        If ScriptID <= 0 Or ScriptID > lscript.Count Then
            Exit Sub
        End If
        lscript.Count = lscript.Count - 1
    End Sub
    ''' <summary>
    ''' Same rule as Pop, applied to the block stack.
    ''' </summary>
    Sub BlockPop(ByRef ScriptBlockID As Short)
        If ScriptBlockID <= 0 Or ScriptBlockID > curparm.Count Then
            Exit Sub
        End If
        curparm.Count = curparm.Count - 1
    End Sub
    ''' <summary>
    ''' Returns True and pops the top buffer, blanking its text, once the last read hit the end, so
    ''' 'Do Until EOF ... MoveNext' releases its buffer by itself. With no buffer open it returns
    ''' True after a message.
    ''' </summary>
    Function EOF() As Boolean
        If lscript.Count <= 0 Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript.EOF No Start Buffer specified", MsgBoxStyle.Critical)
            End If
            EOF = True
            Exit Function
        End If
        If lscript.Item(lscript.Count).EOF Then
            lscript.Item(lscript.Count).Buffer = ""
            lscript.Count = lscript.Count - 1
            If lscript.Count < 0 Then
                If EngineBase.ec.SilentRunning = False Then
                    MsgBox("oScript.EOF Stack poped below 0. Check nesting and exit for oScrip loops", MsgBoxStyle.Critical)
                End If
                lscript.Count = 0
            End If
            EOF = True
        Else
            EOF = False
        End If
    End Function
    ''' <summary>
    ''' Raw text of the line last read, without its line break.
    ''' </summary>
    ReadOnly Property Text() As String
        Get
            Text = lscript.Item(lscript.Count).Text
        End Get
    End Property
    ''' <summary>
    ''' Full text of the top buffer, including edits made by the Find methods and AtSamePosition.
    ''' </summary>
    ReadOnly Property Buffer() As String
        Get
            Dim Ss As Integer
            Ss = lscript.Count
            Buffer = lscript.Item(Ss).Buffer
        End Get
    End Property
    ReadOnly Property Code() As String
        Get
            Dim Ss As Integer
            Dim i As Integer
            Ss = lscript.Count
            ' The stored Code may carry a ':n' type suffix from the typed format; only the part
            ' before the first ':' is returned, so 'Qty:3' gives 'Qty'.
            i = InStr(lscript.Item(Ss).Code, ":")
            If i <> 0 Then
                Code = Left(lscript.Item(Ss).Code, i - 1)
            Else
                Code = lscript.Item(Ss).Code
            End If
        End Get
    End Property
    ''' <summary>
    ''' Value converted by ScriptTransfer according to the line's type suffix; a line without a
    ''' suffix gives the raw string.
    ''' </summary>
    ReadOnly Property Value() As Object
        Get
            Dim Ss As Integer
            Ss = lscript.Count
            Value = lscript.Item(Ss).Value
        End Get
    End Property
    ''' <summary>
    ''' VariantType number of Value: 8 for strings and untyped lines, 2 Short, 3 Integer, 4 Single,
    ''' 5 Double, 6 Currency or Decimal, 7 Date, 11 Boolean, 17 Byte.
    ''' </summary>
    ReadOnly Property ValueType() As Short
        Get
            Dim Ss As Integer
            Ss = lscript.Count
            ValueType = lscript.Item(Ss).DataType
        End Get
    End Property
    ''' <summary>
    ''' Searches the top buffer from its start for a line whose code is Code and, on a match,
    ''' applies Operation to it. The result is inverted: True means no line matched (or no buffer is
    ''' open) and nothing changed; False means the line was found and is now the current line.
    ''' </summary>
    Function Find(ByRef Code As String, ByRef Operation As LS_SCRIPT, Optional ByRef NewCode As String = "", Optional ByRef NewValue As Object = Nothing) As Boolean

        'Operations
        'FOR_DELETE
        'FOR_INSERT
        'FOR_CHANGE
        'FOR_DATA (Default)

        Dim TDS As String
        Dim UDS As Object

        ' Searches from position 1, so repeated calls return the same first match; FindNext
        ' continues from the current position instead.
        Find = ScriptFind(Code, 0, False, False)
        If Find = True Then Exit Function

        ' The replacement code is trimmed here, unlike in FindSpecific and FindNextSpecific; a
        ' missing value becomes an empty string.
        TDS = Trim$(NewCode)
        If IsNothing(NewValue) Then
            UDS = ""
        Else
            UDS = NewValue
        End If
        ' After a match, Position sits just past the found line, so FOR_INSERT adds the new line
        ' after it. FOR_CHANGE and FOR_DELETE work from the DeletePosition recorded by ScriptFind.
        Select Case Operation
            Case LS_SCRIPT.FOR_DELETE
                Call ScriptDelete("")
            Case LS_SCRIPT.FOR_INSERT
                Call ScriptInsert(TDS, UDS)
            Case LS_SCRIPT.FOR_CHANGE
                Call ScriptChange(TDS, UDS)
            Case LS_SCRIPT.FOR_DATA
                Exit Function
        End Select

    End Function
    ''' <summary>
    ''' Inserts a line at the current Position of the top buffer without searching, for example
    ''' right after the line last read or found. Only FOR_INSERT is accepted. If the buffer is at
    ''' EOF a message is shown, but the insert still runs.
    ''' </summary>
    Sub AtSamePosition(ByRef Operation As LS_SCRIPT, Optional ByRef NewCode As Object = Nothing, Optional ByRef NewValue As Object = Nothing)

        If lscript.Count <= 0 Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript.AtSamePosition oScript.Start not executed", MsgBoxStyle.Critical, "ERROR")
            End If
            Exit Sub
        End If

        If lscript.Item(lscript.Count).EOF Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript.AtSamePosition oScript.Find not executed or failed", MsgBoxStyle.Critical, "ERROR")
            End If
        End If

        Dim TDS As String
        Dim TDV As Object
        If IsNothing(NewCode) Then
            TDS = ""
        Else
            TDS = NewCode
        End If
        If IsNothing(NewValue) Then
            TDV = ""
        Else
            TDV = NewValue
        End If
        Select Case Operation
            Case LS_SCRIPT.FOR_INSERT
                Call ScriptInsert(TDS, TDV)
            Case Else
                If EngineBase.ec.SilentRunning = False Then
                    MsgBox("oScript.AtSamePosition Only Insert is supported", MsgBoxStyle.Critical)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Like Find, but searches from the current Position, so successive calls visit each matching
    ''' line in turn. Once Position reaches the end it returns True. The result is inverted as in
    ''' Find.
    ''' </summary>
    Function FindNext(ByRef Code As String, ByRef Operation As LS_SCRIPT, Optional ByRef NewCode As String = "", Optional ByRef NewValue As Object = Nothing) As Boolean

        'Operations
        'FOR_DELETE
        'FOR_INSERT
        'FOR_CHANGE
        'FOR_DATA (Default)

        Dim TDS As String
        Dim UDS As Object

        FindNext = ScriptFind(Code, 0, False, True)
        If FindNext = True Then Exit Function

        TDS = Trim$(NewCode)
        If IsNothing(NewValue) Then
            UDS = ""
        Else
            UDS = NewValue
        End If
        Select Case Operation
            Case LS_SCRIPT.FOR_DELETE
                Call ScriptDelete("")
            Case LS_SCRIPT.FOR_INSERT
                Call ScriptInsert(TDS, UDS)
            Case LS_SCRIPT.FOR_CHANGE
                Call ScriptChange(TDS, UDS)
            Case LS_SCRIPT.FOR_DATA
                Exit Function
        End Select
    End Function
    ''' <summary>
    ''' Finds a line whose code and value both match by building the exact line text. For example,
    ''' Code 'Qty' with an Integer WithValue of 5 first looks for 'Qty:3=5' &amp; vbCrLf, then for
    ''' 'Qty=5' &amp; vbCrLf. The search starts at position 1, and the result is inverted as in
    ''' Find.
    ''' </summary>
    Function FindSpecific(ByRef Code As String, ByRef WithValue As Object, ByRef Operation As LS_SCRIPT, _
                        Optional ByRef NewCode As Object = Nothing, Optional ByRef NewValue As Object = Nothing) As Boolean

        Dim TDS As String
        Dim UDS As Object

        FindSpecific = ScriptFind(Code, WithValue, True, False)
        If FindSpecific = True Then Exit Function

        If IsNothing(NewCode) Then
            TDS = ""
        Else
            TDS = NewCode
        End If
        If IsNothing(NewValue) Then
            UDS = ""
        Else
            UDS = NewValue
        End If
        Select Case Operation
            Case LS_SCRIPT.FOR_DELETE
                Call ScriptDelete("")
            Case LS_SCRIPT.FOR_INSERT
                Call ScriptInsert(TDS, UDS)
            Case LS_SCRIPT.FOR_CHANGE
                Call ScriptChange(TDS, UDS)
            Case LS_SCRIPT.FOR_DATA
                Exit Function
        End Select
    End Function
    ''' <summary>
    ''' FindSpecific continued from the current Position rather than from the start.
    ''' </summary>
    Function FindNextSpecific(ByRef Code As String, ByRef WithValue As Object, ByRef Operation As LS_SCRIPT, _
                            Optional ByRef NewCode As Object = Nothing, Optional ByRef NewValue As Object = Nothing) As Boolean

        Dim TDS As String
        Dim UDS As Object

        FindNextSpecific = ScriptFind(Code, WithValue, True, True)
        If FindNextSpecific = True Then Exit Function

        If IsNothing(NewCode) Then
            TDS = ""
        Else
            TDS = NewCode
        End If
        If IsNothing(NewValue) Then
            UDS = ""
        Else
            UDS = NewValue
        End If
        Select Case Operation
            Case LS_SCRIPT.FOR_DELETE
                Call ScriptDelete("")
            Case LS_SCRIPT.FOR_INSERT
                Call ScriptInsert(TDS, UDS)
            Case LS_SCRIPT.FOR_CHANGE
                Call ScriptChange(TDS, UDS)
            Case LS_SCRIPT.FOR_DATA
                Exit Function
        End Select
    End Function
    ''' <summary>
    ''' Builds the new line in the buffer's format and splices it in before the character at
    ''' Position. Example: in 'A=1' &amp; vbCrLf &amp; 'B=2' &amp; vbCrLf, finding A leaves Position
    ''' 6, so 'C=3' &amp; vbCrLf lands between the two lines. When Position is past the text, the
    ''' line is appended.
    ''' </summary>
    Private Sub ScriptInsert(ByRef NewCode As String, ByRef NewValue As Object)

        Dim Buffer As String
        Dim i As Integer
        Dim Ss As Integer

        Buffer = ""
        Ss = lscript.Count

        ' A blank code would produce a line starting with '=', which ScriptTransfer does not read
        ' as having a code, so it is refused.
        If NewCode = vbNullString Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript Insert mode" & vbLf & "Code is blank", MsgBoxStyle.Critical, "ERROR")
            End If
            Exit Sub
        End If
        If lscript.Item(Ss).UseDataTypeFormat Then
            Call ScriptAdd2(Buffer, NewCode, NewValue)
        Else
            Call ScriptAdd(Buffer, NewCode, NewValue)
        End If

        i = lscript.Item(Ss).Position - 1

        If i >= Len(lscript.Item(Ss).Buffer) Then
            lscript.Item(Ss).Buffer = lscript.Item(Ss).Buffer & Buffer
        Else
            lscript.Item(Ss).Buffer = Left$(lscript.Item(Ss).Buffer, i) & Buffer & Mid$(lscript.Item(Ss).Buffer, i + 1)
        End If

    End Sub
    ''' <summary>
    ''' Builds the replacement line in the buffer's format and lets ScriptDelete cut the found line
    ''' and put the replacement in its place.
    ''' </summary>
    Private Sub ScriptChange(ByRef NewCode As String, ByRef NewValue As Object)
        Dim Buffer As String
        Dim Ss As Integer

        Buffer = ""
        Ss = lscript.Count

        If NewCode = vbNullString Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript Change mode" & vbLf & "Code is blank", MsgBoxStyle.Critical, "ERROR")
            End If
            Exit Sub
        End If
        If lscript.Item(Ss).UseDataTypeFormat Then
            Call ScriptAdd2(Buffer, NewCode, NewValue)
        Else
            Call ScriptAdd(Buffer, NewCode, NewValue)
        End If

        Call ScriptDelete(Buffer)

    End Sub
    ''' <summary>
    ''' Removes the line found by ScriptFind, or replaces it with ReplaceWithChangeBuffer (empty for
    ''' a plain delete). i becomes the first character of the found line: DeletePosition + 1, or 1
    ''' at the buffer start. k is moved to the last line-break character ending that line, and
    ''' Mid(i, k - i + 1) is the span replaced.
    ''' </summary>
    Private Sub ScriptDelete(ByRef ReplaceWithChangeBuffer As String)

        Dim i As Integer
        Dim k As Integer
        Dim Ss As Integer

        Ss = lscript.Count
        i = lscript.Item(Ss).DeletePosition
        If i > 1 Then
            i = i + 1
        End If
        ' Re-reading from DeletePosition moves Position past what was read there, which gives k
        ' its starting point below.
        lscript.Item(Ss).Position = lscript.Item(Ss).DeletePosition

        Call ScriptTransfer()

        ' At the buffer start the re-read consumed the whole found line, so k steps back two
        ' characters. Example: 'A=1' & vbCrLf & 'B' gives Position 6 and k 4; the loop then moves
        ' k to 5, the LF, and span 1..5 is 'A=1' & vbCrLf.
        If i = 1 Then
            k = lscript.Item(Ss).Position - 2
        Else
            k = lscript.Item(Ss).Position
        End If

        ' Advances k to the first CR or LF, then over any further CR or LF characters, so blank
        ' lines that follow the found line are removed with it.
        Do While k < Len(lscript.Item(Ss).Buffer)
            k = k + 1
            Select Case Mid$(lscript.Item(Ss).Buffer, k, 1)
                Case vbLf, vbCr
                    Do While True
                        If k >= Len(lscript.Item(Ss).Buffer) Then Exit Do
                        Select Case Mid$(lscript.Item(Ss).Buffer, k + 1, 1)
                            Case vbLf, vbCr
                                k = k + 1
                            Case Else
                                Exit Do
                        End Select
                    Loop
                    Exit Do
            End Select
        Loop

        ' When the text at i equals the current Code followed by =@START (untyped) or :8=@START
        ' (typed), the span is extended through the next '@END' & vbCrLf so that the whole
        ' multi-line value goes with the line.
        If Mid$(lscript.Item(Ss).Buffer, i, Len(lscript.Item(Ss).Code & "=@START" & vbCrLf)) = lscript.Item(Ss).Code & "=@START" & vbCrLf Then
            k = InStr(i, lscript.Item(Ss).Buffer, "@END" & vbCrLf)
            If k <> 0 Then
                k = k + Len("@END" & vbCrLf)
            End If
        ElseIf Mid$(lscript.Item(Ss).Buffer, i, Len(lscript.Item(Ss).Code & ":" & 8 & "=@START" & vbCrLf)) = lscript.Item(Ss).Code & ":" & 8 & "=@START" & vbCrLf Then
            k = InStr(i, lscript.Item(Ss).Buffer, "@END" & vbCrLf)
            If k <> 0 Then
                k = k + Len("@END" & vbCrLf)
            End If
        End If

        ' ScriptStringReplace replaces the first occurrence of the span at or after i, which is
        ' the span itself.
        If i = 1 Then
            Call ScriptStringReplace(lscript.Item(Ss).Buffer, i, Mid$(lscript.Item(Ss).Buffer, i, k - i + 1), ReplaceWithChangeBuffer)
        Else
            Call ScriptStringReplace(lscript.Item(Ss).Buffer, i, Mid$(lscript.Item(Ss).Buffer, i, k - i + 1), ReplaceWithChangeBuffer)
        End If
        ' Two trailing LFs left by the edit are trimmed; a buffer holding only those two
        ' characters becomes empty.
        If Right$(lscript.Item(Ss).Buffer, 2) = vbLf & vbLf Then
            If Len(lscript.Item(Ss).Buffer) = 2 Then
                lscript.Item(Ss).Buffer = ""
            Else
                lscript.Item(Ss).Buffer = Left$(lscript.Item(Ss).Buffer, Len(lscript.Item(Ss).Buffer) - 2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends 'Code:n=value' &amp; vbCrLf, where n is the VariantType number of Value: 8 String, 2
    ''' Short, 3 Integer, 4 Single, 5 Double, 6 Currency and Decimal, 7 Date, 11 Boolean, 17 Byte.
    ''' Any other type is written as 8 with its string form. ScriptTransfer reads these numbers
    ''' back.
    ''' </summary>
    Private Sub ScriptAdd2(ByRef Buffer As String, ByRef Code As String, ByRef Value As Object)

        Static SingleDouble As Boolean
        Static Locale As String
        Dim TL As String

        ' The current decimal separator is found once by formatting 1.2 and taking its second
        ' character, a dot or a comma. Numbers are then written with '.' whatever the locale, so
        ' 1,5 becomes 1.5.
        If SingleDouble = False Then
            SingleDouble = True
            Locale = Mid$(Format(1.2, "0.0"), 2, 1)
        End If

        Select Case VarType(Value)
            Case VariantType.String
                ' Strings containing LF are wrapped as ':8=@START', CRLF, the text, CRLF, '@END',
                ' so that their line breaks do not end the line.
                If InStr(Value, vbLf) Then
                    TL = (":" & 8 & "=@START") & (vbCrLf + Value + vbCrLf + "@END")
                Else
                    TL = (":" & 8 & "=") & Value
                End If
            Case VariantType.Short
                TL = (":" & 2 & "=") & Value
            Case VariantType.Integer
                TL = (":" & 3 & "=") & Value
            Case VariantType.Single
                TL = (":" & 4 & "=") + Replace(Value, Locale, ".")
            Case VariantType.Double
                TL = (":" & 5 & "=") + Replace(Value, Locale, ".")
            Case VariantType.Currency, VariantType.Decimal
                TL = (":" & 6 & "=") + Replace(Value, Locale, ".")
            Case VariantType.Date
                ' Dates use a fixed pattern; the colons are escaped so the locale's time separator
                ' is not used.
                TL = (":" & 7 & "=") + Format(Value, "yyyy-MM-dd HH\:mm\:ss")
            Case VariantType.Boolean
                ' Booleans are stored as their Short value, -1 for True and 0 for False; reading
                ' back goes through Val and CBool.
                TL = (":" & 11 & "=") + CStr(CShort(Value))
            Case VariantType.Byte
                TL = (":" & 17 & "=") & Value
            Case Else
                TL = (":" & 8 & "=") & Value
        End Select
        Buffer = Buffer + Code + TL + vbCrLf

    End Sub
    ''' <summary>
    ''' Untyped counterpart of ScriptAdd2: appends 'Code=value' &amp; vbCrLf with the same
    ''' multi-line wrapping, date pattern and dot-separated numbers, but with no type number, so a
    ''' reader gets the value back as a string.
    ''' </summary>
    Private Sub ScriptAdd(ByRef Buffer As String, ByRef Code As String, ByRef Value As Object)

        Static SingleDouble As Boolean
        Static Locale As String

        If SingleDouble = False Then
            SingleDouble = True
            Locale = Mid$(Format(1.2, "0.0"), 2, 1)
        End If

        Select Case VarType(Value)
            Case VariantType.String
                If InStr(Value, vbLf) Then
                    Buffer = Buffer + Code + "=@START" + vbCrLf & Value & vbCrLf & "@END" & vbCrLf
                Else
                    Buffer = Buffer + Code + "=" & Value & vbCrLf
                End If
            Case VariantType.Date
                Buffer = Buffer + Code + "=" + Format(Value, "yyyy-MM-dd HH\:mm\:ss") + vbCrLf
            Case VariantType.Single, VariantType.Double, VariantType.Currency, VariantType.Decimal
                Buffer = Buffer + Code + "=" + Replace(Value, Locale, ".") + vbCrLf
            Case VariantType.Boolean
                Buffer = Buffer + Code + "=" + CStr(CShort(Value)) + vbCrLf
            Case Else
                Buffer = Buffer + Code + "=" & Value & vbCrLf
        End Select

    End Sub
    ''' <summary>
    ''' Reads the line starting at Position of the top buffer into Text, Code and Data, and also
    ''' DataType and Value when the line has a code. It then moves Position to the start of the
    ''' following line. At the end of the text it sets EOF and resets Position to 1.
    ''' </summary>
    Private Sub ScriptTransfer()

        Dim i As Integer
        Dim j As Integer
        Dim MarkerPos As Integer
        Dim Ss As Integer

        Ss = lscript.Count
        lscript.Item(Ss).EOF = False
        lscript.Item(Ss).Text = ""
        lscript.Item(Ss).Code = ""
        lscript.Item(Ss).Data = ""

        i = InStr(lscript.Item(Ss).Position, lscript.Item(Ss).Buffer, vbLf)
        If i = lscript.Item(Ss).Position Then
            i = InStr(lscript.Item(Ss).Position, lscript.Item(Ss).Buffer, vbLf)
        End If

        ' The line ends at the first CR or LF. When the first CR and LF are adjacent (CRLF or
        ' LFCR), the later one is taken so both belong to this line; otherwise the earlier one is.
        ' Example: 'A=1' & vbCrLf & 'B=2' gives CR at 4 and LF at 5, so MarkerPos is 5 and the
        ' next read starts at 6.
        j = InStr(lscript.Item(Ss).Position, lscript.Item(Ss).Buffer, vbCr)
        If i = 0 And j <> 0 Then MarkerPos = j
        If j = 0 And i <> 0 Then MarkerPos = i

        If i <> 0 And j <> 0 Then
            If i = j + 1 Then
                MarkerPos = i
            ElseIf j = i + 1 Then
                MarkerPos = j
            ElseIf i < j Then
                MarkerPos = i
            Else
                MarkerPos = j
            End If
        End If

        ' No line break is left and nothing lies past Position, so the end has been reached.
        If MarkerPos = 0 And lscript.Item(Ss).Position >= Len(lscript.Item(Ss).Buffer) Then
            lscript.Item(Ss).EOF = True
            lscript.Item(Ss).Position = 1
            Exit Sub
        End If

        ' A last line without a break: Position jumps to the last character so that the next call
        ' reports EOF.
        If MarkerPos = 0 Then
            lscript.Item(Ss).Text = Mid$(lscript.Item(Ss).Buffer, lscript.Item(Ss).Position)
            lscript.Item(Ss).Position = Len(lscript.Item(Ss).Buffer)
            GoTo TransferCrLfTrim
        End If

        ' Text is cut at its first LF and then at its first CR, leaving at most one break
        ' character, which the loops below strip.
        lscript.Item(Ss).Text = Mid$(lscript.Item(Ss).Buffer, lscript.Item(Ss).Position)
        lscript.Item(Ss).Position = MarkerPos + 1

        i = InStr(lscript.Item(Ss).Text, vbLf)
        If i Then lscript.Item(Ss).Text = Left$(lscript.Item(Ss).Text, i)
        j = InStr(lscript.Item(Ss).Text, vbCr)
        If j Then lscript.Item(Ss).Text = Left$(lscript.Item(Ss).Text, j)

TransferCrLfTrim:
        ' Strips trailing characters with codes up to CR (13) and leading ones with codes up to LF
        ' (10).
        Do While Right$(lscript.Item(Ss).Text, 1) <= vbCr
            If lscript.Item(Ss).Text = vbNullString Then Exit Do
            lscript.Item(Ss).Text = Left$(lscript.Item(Ss).Text, Len(lscript.Item(Ss).Text) - 1)
        Loop

        Do While Left$(lscript.Item(Ss).Text, 1) <= vbLf
            If lscript.Item(Ss).Text = vbNullString Then Exit Do
            lscript.Item(Ss).Text = Right$(lscript.Item(Ss).Text, Len(lscript.Item(Ss).Text) - 1)
        Loop

        ' Splits at the first '='. A line with no '=', or one starting with '=', gets no Code, and
        ' DataType and Value then keep what they held from the previous line. A line ending in '='
        ' gets an empty Data.
        i = InStr(lscript.Item(Ss).Text, "=")
        If i > 1 Then
            lscript.Item(Ss).Code = Trim$(Left$(lscript.Item(Ss).Text, i - 1))
            If i <> Len(lscript.Item(Ss).Text) Then
                lscript.Item(Ss).Data = Mid$(lscript.Item(Ss).Text, i + 1)
                ' A multi-line value: Data becomes everything from the next line up to the CRLF
                ' before '@END', and Position skips past '@END' & vbCrLf. Without that end marker,
                ' Position moves to the end and the routine returns before setting Value.
                If lscript.Item(Ss).Data = "@START" Then
                    i = InStr(lscript.Item(Ss).Position, lscript.Item(Ss).Buffer, vbCrLf + "@END" + vbCrLf)
                    If i = 0 Then
                        lscript.Item(Ss).Position = Len(lscript.Item(Ss).Buffer)
                        Exit Sub
                    Else
                        lscript.Item(Ss).Data = Mid$(lscript.Item(Ss).Buffer, lscript.Item(Ss).Position, i - lscript.Item(Ss).Position)
                        lscript.Item(Ss).Position = i + Len(vbCrLf + "@END" + vbCrLf)
                    End If
                End If
            End If

            'DATATYPE
            j = InStr(lscript.Item(Ss).Code, ":")
            ' The number after ':' in Code picks the conversion. 14 (Decimal) is read as 6, and
            ' unknown numbers fall back to a string. Val parses with '.' as the decimal separator,
            ' which matches what ScriptAdd2 writes.
            If j Then
                Select Case Val(Mid$(lscript.Item(Ss).Code, j + 1))
                    Case 8
                        lscript.Item(Ss).DataType = 8
                        lscript.Item(Ss).Value = lscript.Item(Ss).Data
                    Case 2
                        lscript.Item(Ss).DataType = 2
                        lscript.Item(Ss).Value = CShort(Val(lscript.Item(Ss).Data))
                    Case 3
                        lscript.Item(Ss).DataType = 3
                        lscript.Item(Ss).Value = CInt(Val(lscript.Item(Ss).Data))
                    Case 4
                        lscript.Item(Ss).DataType = 4
                        lscript.Item(Ss).Value = CSng(Val(lscript.Item(Ss).Data))
                    Case 5
                        lscript.Item(Ss).DataType = 5
                        lscript.Item(Ss).Value = EngineBase.ValDouble(lscript.Item(Ss).Data)
                    Case 14, 6
                        lscript.Item(Ss).DataType = 6
                        lscript.Item(Ss).Value = EngineBase.ValCurrency(lscript.Item(Ss).Data)
                    Case 7
                        lscript.Item(Ss).DataType = 7
                        lscript.Item(Ss).Value = ScriptConvDateAllLanguages(lscript.Item(Ss).Data)
                    Case 11
                        lscript.Item(Ss).DataType = 11
                        lscript.Item(Ss).Value = CBool(Val(lscript.Item(Ss).Data))
                    Case 17
                        lscript.Item(Ss).DataType = 17
                        lscript.Item(Ss).Value = CByte(Val(lscript.Item(Ss).Data))
                    Case Else
                        lscript.Item(Ss).DataType = 8
                        lscript.Item(Ss).Value = lscript.Item(Ss).Data
                End Select
            Else
                lscript.Item(Ss).DataType = 8
                lscript.Item(Ss).Value = lscript.Item(Ss).Data
            End If
        End If

    End Sub
    ''' <summary>
    ''' Parses a date string in the current culture. If that fails, dots are replaced by dashes and
    ''' parsing is tried again, so a day.month.year form is read as day-month-year. If that also
    ''' fails, the engine's LE_DATE_IS_NULL value is returned.
    ''' </summary>
    Private Function ScriptConvDateAllLanguages(ByRef DateValue As String) As Date

        Dim t As String

        If IsDate(DateValue) Then
            ScriptConvDateAllLanguages = CDate(DateValue)
            Exit Function
        End If
        t = Replace(DateValue, ".", "-")
        If IsDate(t) Then
            ScriptConvDateAllLanguages = CDate(t)
            Exit Function
        End If
        ScriptConvDateAllLanguages = EngineBase.LE_DATE_IS_NULL

    End Function
    ''' <summary>
    ''' Core of the four Find methods; returns True for not found and False for found. It first
    ''' marks the top buffer EOF, so a failed search leaves it there. A plain search looks for
    ''' 'Code:' (typed lines) and then 'Code=' (untyped lines); a specific search looks for the full
    ''' line built by ScriptAdd2, then by ScriptAdd.
    ''' </summary>
    Private Function ScriptFind(ByRef Code As String, ByRef WithValue As Object, ByRef Specific As Boolean, ByRef FindNext As Boolean) As Boolean

        Dim Buffer As String
        Dim i As Integer
        Dim ScriptID As Integer

        Buffer = ""
        ScriptFind = True
        If lscript.Count <= 0 Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("ScriptFind oScript.Start executed", MsgBoxStyle.Critical, "ERROR")
            End If
            Exit Function
        End If

        ScriptID = lscript.Count
        lscript.Item(ScriptID).EOF = True
        lscript.Item(ScriptID).DeletePosition = 0

        If lscript.Item(ScriptID).Buffer = vbNullString Then Exit Function
        ' FindNext continues from the current Position, which after a match is past the found
        ' line; at or past the last character nothing is left to search. Otherwise the search
        ' restarts at 1.
        If FindNext = True Then
            If lscript.Item(ScriptID).Position < 1 Then
                lscript.Item(ScriptID).Position = 1
            ElseIf lscript.Item(ScriptID).Position >= Len(lscript.Item(ScriptID).Buffer) Then
                Exit Function
            End If
        Else
            lscript.Item(ScriptID).Position = 1
        End If

        If Specific Then
            Call ScriptAdd2(Buffer, Code, WithValue)
            i = InStr(lscript.Item(ScriptID).Position, lscript.Item(ScriptID).Buffer, Buffer)
        Else
            i = InStr(lscript.Item(ScriptID).Position, lscript.Item(ScriptID).Buffer, Code & ":")
        End If
        ' A hit counts only at the buffer start or right after CR or LF, so that 'Qty=' is not
        ' taken from inside 'OldQty='.
        If i > 1 Then
            Select Case Mid$(lscript.Item(ScriptID).Buffer, i - 1, 1)
                Case vbLf, vbCr
                Case Else
                    i = 0
            End Select
        End If
        'If Not found check text only
        If i = 0 Then
            If Specific Then
                Buffer = ""
                Call ScriptAdd(Buffer, Code, WithValue)
                i = InStr(lscript.Item(ScriptID).Position, lscript.Item(ScriptID).Buffer, Buffer)
            Else
                i = InStr(lscript.Item(ScriptID).Position, lscript.Item(ScriptID).Buffer, Code & "=")
            End If
            If i > 1 Then
                Select Case Mid$(lscript.Item(ScriptID).Buffer, i - 1, 1)
                    Case vbLf, vbCr
                    Case Else
                        i = 0
                End Select
            End If
            If i = 0 Then Exit Function
        End If

        ' DeletePosition is the line break just before the match, or 1 when the match is at the
        ' buffer start; ScriptDelete depends on this value.
        If i > 1 Then
            lscript.Item(ScriptID).DeletePosition = i - 1
        Else
            lscript.Item(ScriptID).DeletePosition = 1
        End If

        ' Reads the matched line so that Code, Data and Value describe it and Position points past
        ' it.
        lscript.Item(ScriptID).Position = i
        Call ScriptTransfer()

        lscript.Item(ScriptID).EOF = False
        ScriptFind = False

    End Function
    ''' <summary>
    ''' Pushes a new buffer, growing the array ten slots at a time, and reads its first line; an
    ''' empty buffer starts at EOF. A depth over 10 shows a warning once per instance, pointing at
    ''' loops left without Finish or Pop.
    ''' </summary>
    Private Function ScriptStart(ByRef Buffer As String, ByRef UseDataTypeFormat As Boolean) As Short

        Dim Tc As Integer
        Dim i As Integer

        lscript.Count = lscript.Count + 1

        If lscript.Count > 10 And lscript.StackWarningDone = 0 Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript.Start Stack is over 10" & vbLf & "Check exit points on nesting and " _
                       & "add oScript.Finish or oScript.Pop ScriptID", MsgBoxStyle.Critical, "ERROR")
            End If
            lscript.StackWarningDone = -1
        End If

        If lscript.Count > lscript.Max Then
            lscript.Max = lscript.Max + 10
            ReDim Preserve lscript.Item(lscript.Max)
        End If

        Tc = lscript.Count
        ' Boolean True converts to -1 and False to 0, which ScriptInsert and ScriptChange test as
        ' nonzero.
        lscript.Item(Tc).UseDataTypeFormat = CType(UseDataTypeFormat, Short)
        lscript.Item(Tc).Buffer = Buffer
        If Len(Buffer) = 0 Then
            lscript.Item(Tc).EOF = True
        Else
            lscript.Item(Tc).EOF = False
        End If
        lscript.Item(Tc).Text = ""
        lscript.Item(Tc).Code = ""
        lscript.Item(Tc).Data = ""
        lscript.Item(Tc).Value = ""
        lscript.Item(Tc).Position = 1
        ScriptStart = lscript.Count

        i = lscript.Count

        Call ScriptTransfer()

    End Function
    ''' <summary>
    ''' Replaces the first occurrence of Replace_Renamed at or after StartingAtPosition with
    ''' WithString. Nothing happens when the search text is empty, equals the replacement, or is not
    ''' found. The first-position and last-position cases give the same result as the general one.
    ''' </summary>
    Private Sub ScriptStringReplace(ByRef Orginal As String, ByRef StartingAtPosition As Integer, ByRef Replace_Renamed As String, ByRef WithString As String)

        Dim Final As String
        Dim TLN As Integer

        Final = Orginal

        If Replace_Renamed = WithString Or Replace_Renamed = vbNullString Then Exit Sub

        TLN = InStr(StartingAtPosition, Final, Replace_Renamed)
        Select Case TLN
            Case 0
            Case 1
                Final = WithString & Mid$(Final, TLN + Len(Replace_Renamed))
            Case Len(Final) - Len(Replace_Renamed) + 1
                Final = Left$(Final, TLN - 1) & WithString
            Case Else
                Final = Left$(Final, TLN - 1) & WithString & Mid$(Final, TLN + Len(Replace_Renamed))
        End Select

        Orginal = Final
    End Sub

#Region "oScript Blocks"
    'Block Parms
    Sub BlockFind(ByRef Buffer As String)
        ' Pushes Buffer onto the block stack and reads its first line into BlockData; walk it with
        ' BlockEof and BlockMoveNext.
        Call StringBlockFind(Buffer)
    End Sub
    ''' <summary>
    ''' True once the lines are used up. It then also pops the block entry, and with it the
    ''' line-field state kept in the same entry.
    ''' </summary>
    Function BlockEof() As Boolean
        BlockEof = StringBlockEof()
    End Function
    ''' <summary>
    ''' Current line of the top block, already trimmed.
    ''' </summary>
    Function BlockData() As String
        Dim TX As Short
        TX = curparm.Count
        BlockData = curparm.Item(TX).BlockData
    End Function
    Sub BlockMoveNext()
        Call StringBlockMoveNext()
    End Sub
    'Line Fields
    Sub LineFieldsFind(ByRef Buffer As String, ByRef Delimter As String)
        ' Splits Buffer at Delimter and reads the first field into the top block entry; no new
        ' entry is pushed. Delimter is trimmed, so one made only of spaces becomes empty and ends
        ' the walk at once.
        Call ParmFieldsFind(Buffer, Delimter)
    End Sub
    ''' <summary>
    ''' True when the fields are used up; unlike BlockEof, it does not pop.
    ''' </summary>
    Function LineFieldsEof() As Boolean
        LineFieldsEof = ParmFieldsEof()
    End Function
    Function LineFieldsData() As String
        Dim TX As Short
        TX = curparm.Count
        LineFieldsData = curparm.Item(TX).FieldData
    End Function
    Sub LineFieldsMoveNext()
        Call ParmFieldsMoveNext()
    End Sub
    ''' <summary>
    ''' Pushes a block entry, growing the array five slots at a time and warning once past depth 10,
    ''' then reads the first line. The return value is always True, since Count is at least 1 here.
    ''' </summary>
    Private Function StringBlockFind(ByRef Buffer As String) As Boolean

        Dim t As Short

        curparm.Count = curparm.Count + 1

        If curparm.Count > 10 And curparm.StackWarningDone = 0 Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript.StringBlockFind Stack is over 10" & vbLf & "Check exit points on nesting and " _
                       & "add oScript.Finish", MsgBoxStyle.Critical, "ERROR")
            End If
            curparm.StackWarningDone = -1
        End If

        If curparm.Count > curparm.Max Then
            curparm.Max = curparm.Max + 5
            ReDim Preserve curparm.Item(curparm.Max)
        End If

        StringBlockFind = CBool(curparm.Count)
        t = curparm.Count
        curparm.Item(t).BlockBuffer = Buffer
        curparm.Item(t).BlockPos = 0

        Call StringBlockTransfer()

    End Function
    ''' <summary>
    ''' With an empty block stack, returns True after a message.
    ''' </summary>
    Private Function StringBlockEof() As Boolean
        If curparm.Count <= 0 Then
            If EngineBase.ec.SilentRunning = False Then
                MsgBox("oScript.StringBlockEof No Find Buffer specified", MsgBoxStyle.Critical)
            End If
            StringBlockEof = True
            Exit Function
        End If

        If curparm.Item(curparm.Count).BlockEof Then
            curparm.Item(curparm.Count).BlockBuffer = ""
            curparm.Count = curparm.Count - 1
            If curparm.Count < 0 Then
                If EngineBase.ec.SilentRunning = False Then
                    MsgBox("oScript.StringBlockEof Stack poped below 0. Check nesting and exit for oScript loops", MsgBoxStyle.Critical)
                End If
                curparm.Count = 0
            End If
            StringBlockEof = True
        Else
            StringBlockEof = False
        End If

    End Function
    Private Sub StringBlockMoveNext()
        Call StringBlockTransfer()
    End Sub
    ''' <summary>
    ''' Reads the line starting at BlockPos into BlockData and moves BlockPos past the break.
    ''' Example: 'AB' &amp; vbCrLf &amp; 'CD' gives 'AB' with BlockPos 5, then 'CD' with BlockPos 6,
    ''' then BlockEof. A blank buffer, or a BlockPos at or past the last character, sets BlockEof.
    ''' </summary>
    Private Sub StringBlockTransfer()

        Dim i As Integer
        Dim j, k As Integer
        Dim ss As Integer

        ss = curparm.Count
        If Trim$(curparm.Item(ss).BlockBuffer) = vbNullString Or curparm.Item(ss).BlockPos >= Len(curparm.Item(ss).BlockBuffer) Then
            curparm.Item(ss).BlockEof = True
            curparm.Item(ss).BlockData = ""
            Exit Sub
        End If

        curparm.Item(ss).BlockEof = False
        If curparm.Item(ss).BlockPos = 0 Then
            i = 1
            curparm.Item(ss).BlockPos = 1
        Else
            i = curparm.Item(ss).BlockPos
        End If

        j = InStr(curparm.Item(ss).BlockPos, curparm.Item(ss).BlockBuffer, vbCr)
        k = InStr(curparm.Item(ss).BlockPos, curparm.Item(ss).BlockBuffer, vbLf)
        ' Precedence makes this (k <> 0 And k < j) Or j = 0, so j becomes the earliest CR or LF.
        If k <> 0 And k < j Or j = 0 Then j = k
        ' No break is left, or the break is the final character, so the rest is the last line.
        ' BlockPos moves to the end so the next call reports EOF.
        If j = 0 Or j = Len(curparm.Item(ss).BlockBuffer) Then
            curparm.Item(ss).BlockData = Mid$(curparm.Item(ss).BlockBuffer, i)
            If j <> 0 Then curparm.Item(ss).BlockData = Trim$(Mid$(curparm.Item(ss).BlockBuffer, i, j - i))
            curparm.Item(ss).BlockPos = Len(curparm.Item(ss).BlockBuffer)
            Exit Sub
        End If
        If j = 0 Then
            curparm.Item(ss).BlockData = Trim$(Mid$(curparm.Item(ss).BlockBuffer, i + 1))
            curparm.Item(ss).BlockPos = Len(curparm.Item(ss).BlockBuffer)
            GoTo BlockTransDataTrim
        End If

        ' At the first read, the text before the break is taken; an empty first line gives ''.
        If i = 1 Then
            curparm.Item(ss).BlockData = Trim$(Left$(curparm.Item(ss).BlockBuffer, j - 1))
        ElseIf j = i Then
            curparm.Item(ss).BlockData = ""
        Else
            curparm.Item(ss).BlockData = Trim$(Mid$(curparm.Item(ss).BlockBuffer, i, j - i))
        End If
        curparm.Item(ss).BlockPos = j

        If j < Len(curparm.Item(ss).BlockBuffer) Then
            ' Skips every character below space after the break, so CRLF pairs and runs of empty
            ' lines are passed over in one step.
            Do While Mid$(curparm.Item(ss).BlockBuffer, curparm.Item(ss).BlockPos, 1) < " " And curparm.Item(ss).BlockPos <= Len(curparm.Item(ss).BlockBuffer)
                curparm.Item(ss).BlockPos = curparm.Item(ss).BlockPos + 1
            Loop
        End If

BlockTransDataTrim:
        ' Removes CR and LF characters from both ends of BlockData.
        Do Until Right$(curparm.Item(ss).BlockData, 1) >= " " And Left$(curparm.Item(ss).BlockData, 1) >= " " Or curparm.Item(ss).BlockData = vbNullString
            If Right$(curparm.Item(ss).BlockData, 1) = vbLf Then
                curparm.Item(ss).BlockData = Left$(curparm.Item(ss).BlockData, Len(curparm.Item(ss).BlockData) - 1)
            End If
            If Right$(curparm.Item(ss).BlockData, 1) = vbCr Then
                curparm.Item(ss).BlockData = Left$(curparm.Item(ss).BlockData, Len(curparm.Item(ss).BlockData) - 1)
            End If
            If Left$(curparm.Item(ss).BlockData, 1) = vbLf And Len(curparm.Item(ss).BlockData) > 1 Then
                curparm.Item(ss).BlockData = Mid$(curparm.Item(ss).BlockData, 2)
            End If
            If Left$(curparm.Item(ss).BlockData, 1) = vbCr And Len(curparm.Item(ss).BlockData) > 1 Then
                curparm.Item(ss).BlockData = Mid$(curparm.Item(ss).BlockData, 2)
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Resets the field walk in the top block entry and reads the first field.
    ''' </summary>
    Private Sub ParmFieldsFind(ByRef Buffer As String, ByRef Delimter As String)
        Dim i As Integer
        i = curparm.Count
        curparm.Item(i).BufferLine = Buffer
        curparm.Item(i).FieldPos = 0
        curparm.Item(i).FieldData = ""
        curparm.Item(i).Delimter = Trim$(Delimter)
        Call ParmFieldsTransfer()

    End Sub
    Private Function ParmFieldsEof() As Boolean
        ' FieldEof holds -1 or 0, so CBool gives True or False.
        ParmFieldsEof = CBool(curparm.Item(curparm.Count).FieldEof)
    End Function
    Private Sub ParmFieldsMoveNext()
        Call ParmFieldsTransfer()
    End Sub
    ''' <summary>
    ''' Reads the next field. FieldPos is 0 before the first field and afterwards points at the
    ''' delimiter that closed the previous one, so searching from FieldPos finds that delimiter
    ''' again and the field lies after it. Example: 'a,b,c' with ',' gives 'a' (FieldPos 2), 'b'
    ''' (FieldPos 4), 'c' (FieldPos 5), then EOF.
    ''' </summary>
    Private Sub ParmFieldsTransfer()

        Dim i As Integer
        Dim j As Integer
        Dim ss As Integer

        ss = curparm.Count

        ' A blank line, a blank delimiter or a position at the last character ends the walk.
        If Trim$(curparm.Item(ss).BufferLine) = vbNullString _
            Or curparm.Item(ss).FieldPos >= Len(curparm.Item(ss).BufferLine) _
            Or Trim$(curparm.Item(ss).Delimter) = vbNullString _
            Then
            curparm.Item(ss).FieldEof = -1
            curparm.Item(ss).FieldData = ""
            Exit Sub
        End If

        curparm.Item(ss).FieldEof = 0
        If curparm.Item(ss).FieldPos = 0 Then
            i = 1
        Else
            i = InStr(curparm.Item(ss).FieldPos, curparm.Item(ss).BufferLine, curparm.Item(ss).Delimter)
        End If

        ' A delimiter as the last character yields one empty field with FieldEof still 0; the next
        ' call reports EOF.
        If i = 0 Or i = Len(curparm.Item(ss).BufferLine) Then
            curparm.Item(ss).FieldData = ""
            curparm.Item(ss).FieldPos = Len(curparm.Item(ss).BufferLine)
            Exit Sub
        Else
            j = InStr(i + 1, curparm.Item(ss).BufferLine, curparm.Item(ss).Delimter)
            If j = 0 Then
                ' A first field is taken from the line start only when the line does not open with
                ' the delimiter; otherwise the text after the leading delimiter is used.
                If i = 1 And Left$(curparm.Item(ss).BufferLine, Len(curparm.Item(ss).Delimter)) <> curparm.Item(ss).Delimter Then
                    curparm.Item(ss).FieldData = Trim$(curparm.Item(ss).BufferLine)
                Else
                    curparm.Item(ss).FieldData = Trim$(Mid$(curparm.Item(ss).BufferLine, i + 1))
                End If
                ' Strips trailing characters below space, such as a line's CRLF, from the last
                ' field.
                Do While Right$(curparm.Item(ss).FieldData, 1) < " " And curparm.Item(ss).FieldData <> vbNullString
                    If Right$(curparm.Item(ss).FieldData, 1) = vbLf Then
                        curparm.Item(ss).FieldData = Left$(curparm.Item(ss).FieldData, Len(curparm.Item(ss).FieldData) - 1)
                    End If
                    If Right$(curparm.Item(ss).FieldData, 1) = vbCr Then
                        curparm.Item(ss).FieldData = Left$(curparm.Item(ss).FieldData, Len(curparm.Item(ss).FieldData) - 1)
                    End If
                    If Right$(curparm.Item(ss).FieldData, 1) < " " And curparm.Item(ss).FieldData <> vbNullString Then
                        curparm.Item(ss).FieldData = Left$(curparm.Item(ss).FieldData, Len(curparm.Item(ss).FieldData) - 1)
                    End If
                Loop
                curparm.Item(ss).FieldPos = Len(curparm.Item(ss).BufferLine)
            Else
                If i = 1 And Left$(curparm.Item(ss).BufferLine, Len(curparm.Item(ss).Delimter)) <> curparm.Item(ss).Delimter Then
                    curparm.Item(ss).FieldData = Trim$(Left$(curparm.Item(ss).BufferLine, j - 1))
                Else
                    ' Text between the delimiter at i and the next one at j, trimmed.
                    curparm.Item(ss).FieldData = Trim$(Mid$(curparm.Item(ss).BufferLine, i + Len(curparm.Item(ss).Delimter), j - i - Len(curparm.Item(ss).Delimter)))
                End If
                curparm.Item(ss).FieldPos = j
            End If
        End If


    End Sub

#End Region

End Class

''' <summary>
''' Presents the current product's control tags as a cursor over a two-level table. Each tag has a
''' code and numbered columns, each column with its own code and value, addressed as "TAG" or
''' "TAG::COLUMN". Find, Add and FindUserOptions set the shared fields _Current and
''' _CurrentSubIndex, plus flags that decide whether Code and Value read the logged-on user
''' session's tags, the product's session override list or the product's global definition; Eof and
''' MoveNext then walk that position, so a positioning call must come before any read or write.
''' Around this cursor the class forwards session buffers, buffer resolution, language conversion,
''' table-definition edits, connection pooling and user mapping calls to the csAlchemyBase object
''' given to Initialize, which every member needs. Most failures are posted to the engine's warning
''' window rather than thrown, and several functions return False on success and True on failure.
''' </summary>
Public Class csAlchemyControlTags

    ''' <summary>
    ''' Set only by Find when the full code matches a session override entry; while True, Code and
    ''' Value read SessionOverride.Item(_Current) instead of the global tag list.
    ''' </summary>
    Private _OverrideHit As Boolean
    ''' <summary>
    ''' 1-based index of the current tag in whichever list the flags select. Count + 1 marks the end
    ''' of the global list, which is what Eof tests, and Add resets it to 0 so that 0 can mean no
    ''' match was found.
    ''' </summary>
    Private _Current As Integer
    ''' <summary>
    ''' 1-based column within the current tag; Find starts it at 1, so a plain "TAG" lookup reads
    ''' the first column.
    ''' </summary>
    Private _CurrentSubIndex As Integer
    ''' <summary>
    ''' True after FindUserOptions. It makes MoveNext skip to the next tag whose code is
    ''' _UserOptionsKey followed by two digits and lets UserOptionIndex parse that number; Find and
    ''' Add clear it.
    ''' </summary>
    Private _UserOptionsMode As Boolean
    ''' <summary>
    ''' Prefix chosen by FindUserOptions, "USEROPTION" or "USEROPTIONGROUP", and matched by MoveNext
    ''' with exactly two trailing digits.
    ''' </summary>
    Private _UserOptionsKey As String = ""
    ''' <summary>
    ''' True when the cursor points into the logged-on user session's own copy of the product's
    ''' control tags; Code, the Value getter and the Value setter then use that collection instead
    ''' of the global definition.
    ''' </summary>
    Private _IsUserLocal As Boolean

    ''' <summary>
    ''' Every member reaches the engine, the current product and session indexes and the shared
    ''' definitions through this reference, so it is Nothing until Initialize runs.
    ''' </summary>
    Private AlchemyBase As csAlchemyBase

    ''' <summary>
    ''' Must be called before any other member; it only stores the reference, and nothing later
    ''' checks that it was set.
    ''' </summary>
    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        Me.AlchemyBase = pAlchemyBase
    End Sub

    Public ReadOnly Property ConvertOEMtoANSI() As Boolean
        Get
            ' Passes through the product-level flag held on the base object; this class does no
            ' conversion itself.
            Return AlchemyBase.AlchemyProductConvertOEMtoANSI
        End Get
    End Property

    ''' <summary>
    ''' Returns the code at the cursor, choosing the user-session tags, the override list or the
    ''' global tags by the flags left by the last Find or Add. Any exception is posted as a warning
    ''' and turns into an empty string.
    ''' </summary>
    Public ReadOnly Property Code() As String
        Get
            Dim i As Integer
            Try
                Code = ""
                If _IsUserLocal Then
                    With mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).ControlTags
                        ' The tag index is checked against this session's collection and the
                        ' column index against that tag's column count; if either is out of range,
                        ' a warning is posted instead of reading.
                        If _Current < 1 Or _Current > .Count Then
                            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "No Current Key set (EOF) ")
                        ElseIf _CurrentSubIndex < 1 Or _CurrentSubIndex > .Item(_Current).Count Then
                            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "Invalid Sub Item Index " & _CurrentSubIndex)
                        Else
                            Code = .Item(_Current).ColumnItem(_CurrentSubIndex).Value
                        End If
                    End With
                Else
                    With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
                        If _OverrideHit Then
                            ' After an override hit, _Current indexes the SessionOverride list, so
                            ' it is checked against that list's count rather than the global one.
                            If _Current < 1 Or _Current > .ControlTags.SessionOverride.Count Then
                                AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.Code Get", "No Current Key set (EOF) ")
                            Else
                                ' Override codes can carry a column part, and only the text before
                                ' "::" is returned: "DATE::FROM" gives "DATE". A code without "::"
                                ' is returned whole because InStr gives 0.
                                Code = .ControlTags.SessionOverride.Item(_Current).Code
                                i = InStr(Code, "::")
                                If i Then
                                    Code = Left$(Code, i - 1)
                                End If
                            End If
                        Else
                            Code = .ControlTags.Item(_Current).Code
                        End If
                    End With
                End If
            Catch excep As Exception
                AlchemyBase.Engine.Debug.WarningWindow _
                                     (Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, excep.Message)
                ' An empty string is the failure result, so an empty Code can mean either an empty
                ' code or a failed read.
                Code = ""
            End Try
        End Get
    End Property

    Public ReadOnly Property Index() As Integer
        Get
            ' Raw cursor position; its meaning depends on which list the last Find, Add or
            ' FindUserOptions selected.
            Index = _Current
        End Get
    End Property

    ''' <summary>
    ''' Returns the two-digit number after "USEROPTION" in the current global tag's code, or 0
    ''' outside user-options mode. For "USEROPTION07", Mid from position 11 takes "07", which
    ''' matches "##", and Val gives 7. For a code such as "USEROPTIONX1" the digit test fails, a
    ''' warning is posted and 1 is returned.
    ''' </summary>
    Public ReadOnly Property UserOptionIndex() As Short
        Get
            If _UserOptionsMode Then
                With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
                    If Mid(.ControlTags.Item(_Current).Code, Len("USEROPTION") + 1, 2) Like "##" Then
                        UserOptionIndex = Val(Mid(.ControlTags.Item(_Current).Code, Len("USEROPTION") + 1, 2))
                    Else
                        UserOptionIndex = 1
                        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.UperOptionIndex", "Invalid User Option control tag format used " & .ControlTags.Item(_Current).Code)
                    End If
                End With
            Else
                UserOptionIndex = 0
            End If
        End Get
    End Property

    Public ReadOnly Property SubItemCount() As Integer
        Get
            With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).ControlTags
                ' Column count of the current tag in the global definition only, whatever
                ' _IsUserLocal or _OverrideHit say; _Current must be a valid global index.
                SubItemCount = .Item(_Current).Count
            End With
        End Get
    End Property

    ''' <summary>
    ''' Default property, so tags(2) reads column 2 of the current global tag. Columns are 1-based,
    ''' and an index outside 1..Count posts a warning and returns "??" instead of raising.
    ''' </summary>
    Default Public ReadOnly Property SubItemValue(ByVal index As Short) As String
        Get
            With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).ControlTags
                If index < 1 Or index > .Item(_Current).Count Then
                    AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.SubItemValue", "Invalid Sub Item Index " & index)
                    SubItemValue = "??"
                Else
                    SubItemValue = .Item(_Current).ColumnItem(index).Value
                End If
            End With

        End Get
    End Property

    Public ReadOnly Property SubItemValueGetByCode(ByVal SubItemCode As String) As String
        Get
            Dim CurrentSub As Integer
            SubItemValueGetByCode = "??"
            ' Looks up a column of the current global tag by its column code. Add stores column
            ' codes upper-cased, so the argument is upper-cased before comparing. The first match
            ' wins, and "??" stays the result when nothing matches, including when the tag has no
            ' columns.
            With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).ControlTags.Item(_Current)
                For CurrentSub = 1 To .Count
                    If .ColumnItem(CurrentSub).Code = UCase$(SubItemCode) Then
                        SubItemValueGetByCode = .ColumnItem(CurrentSub).Value
                        Exit Property
                    End If
                Next
            End With
        End Get
    End Property

    Public Property Value() As String
        Get
            ' Value reads the column at (_Current, _CurrentSubIndex) in whichever store the flags
            ' select; any failure is posted and the getter returns "" rather than raising.
            Value = ""
            Try
                If _IsUserLocal Then
                    With mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).ControlTags
                        If _Current < 1 Or _Current > .Count Then
                            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "No Current Key set (EOF) ")
                        ElseIf _CurrentSubIndex < 1 Or _CurrentSubIndex > .Item(_Current).Count Then
                            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.Value Get", "Invalid Sub Item Index " & _CurrentSubIndex)
                        Else
                            Value = .Item(_Current).ColumnItem(_CurrentSubIndex).Value
                        End If
                    End With
                Else
                    With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
                        If _OverrideHit Then
                            If _Current < 1 Or _Current > .ControlTags.SessionOverride.Count Then
                                AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "No Current Key set (EOF) ")
                            Else
                                ' An override entry holds a single value, so _CurrentSubIndex
                                ' plays no part on this path.
                                Value = .ControlTags.SessionOverride.Item(_Current).Value
                            End If
                        Else
                            ' The global path checks both indexes, so a cursor parked at Count + 1
                            ' after a failed Find yields "" with an EOF warning.
                            If _Current < 1 Or _Current > .ControlTags.Count Then
                                AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.Value Get", "No Current Key set (EOF) ")
                            ElseIf _CurrentSubIndex < 1 Or _CurrentSubIndex > .ControlTags.Item(_Current).Count Then
                                AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "Invalid Sub Item Index " & _CurrentSubIndex)
                            Else
                                Value = .ControlTags.Item(_Current).ColumnItem(_CurrentSubIndex).Value
                            End If
                        End If
                    End With
                End If
            Catch excep As Exception
                AlchemyBase.Engine.Debug.WarningWindow _
                                      (Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, excep.Message)
            End Try
        End Get
        Set(ByVal ValueSet As String)
            ' The setter writes only to the user-session copy or to the global definition;
            ' _OverrideHit is not consulted here.
            Try
                If _IsUserLocal Then
                    With mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).ControlTags
                        If _Current < 1 Or _Current > .Count Then
                            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "No Current Key set (EOF) ")
                        ElseIf _CurrentSubIndex < 1 Or _CurrentSubIndex > .Item(_Current).Count Then
                            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "Invalid Sub Item Index " & _CurrentSubIndex)
                        Else
                            ' Only the session's own collection changes, and the product's global
                            ' definition is left as it is.
                            .Item(_Current).ColumnItem(_CurrentSubIndex).Value = ValueSet
                        End If
                    End With
                Else
                    With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
                        If _Current < 1 Or _Current > .ControlTags.Count Then
                            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "No Current Key set (EOF) ")
                        ElseIf _CurrentSubIndex < 1 Or _CurrentSubIndex > .ControlTags.Item(_Current).Count Then
                            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "Invalid Sub Item Index " & _CurrentSubIndex)
                        Else
                            .ControlTags.Item(_Current).ColumnItem(_CurrentSubIndex).Value = ValueSet
                        End If
                    End With
                End If
            Catch excep As Exception
                AlchemyBase.Engine.Debug.WarningWindow _
                                     (Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, excep.Message)
            End Try
        End Set
    End Property

    Public Property SQLcmd() As String
        Get
            ' Reads and writes the SQL command text on the current Alchemy output object directly;
            ' this class keeps no copy.
            SQLcmd = AlchemyBase.curAlchemy.Output.SQLcmd
        End Get
        Set(ByVal Value As String)
            AlchemyBase.curAlchemy.Output.SQLcmd = Value
        End Set
    End Property

    ''Session control tags

    Public Sub SessionBufferClear()
        On Error GoTo Errs

        ' Empties the override text buffer that SessionBufferAdd appends to; the SessionOverride
        ' entries that Find searches are a separate list and are not touched.
        With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            .ControlTags.SessionOverride.OverrideBuffer = ""
        End With
        Exit Sub
Errs:
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.SessionBufferClear", "Error " & Err.Number() & " " & ErrorToString())
    End Sub

    Public Sub SessionBufferAdd(ByRef Code As String, ByRef Value As String)
        On Error GoTo Errs

        With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            ' A code that is blank after trimming is rejected with a warning naming the product,
            ' so no empty "CT" entry is ever added.
            If Trim(Code) = "" Then
                AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.SessionBufferAdd", "Code can not be blank check Fenteno " & AlchemyBase.AlchemyProductDescription)
            Else
                ' Appends one "CT" entry, holding the code and value separated by a tab, to the
                ' current product's override buffer through the script helper. Neither code nor
                ' value is trimmed or upper-cased here.
                AlchemyBase.Engine.Script.Add2(.ControlTags.SessionOverride.OverrideBuffer, "CT", Code & vbTab & Value)
            End If
        End With
        Exit Sub
Errs:
        ' The code and value go into the warning so the failing entry can be identified.
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.SessionBufferAdd", "Error " & Err.Number() & " " & ErrorToString() & vbLf & "Code=" & Code & " Value=" & Value)
    End Sub

    Public Function SessionBufferGet() As String
        On Error GoTo Errs

        With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            ' Returns the buffer text built by SessionBufferAdd calls since the last
            ' SessionBufferClear.
            SessionBufferGet = .ControlTags.SessionOverride.OverrideBuffer
        End With
        Exit Function
Errs:
        SessionBufferGet = True
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.SessionBufferGet", "Error " & Err.Number() & " " & ErrorToString())
    End Function

    Public Function SessionStateSet(ByRef Buffer As String) As Boolean
        ' Forwards the buffer to the base object and hands back its Boolean result unchanged.
        SessionStateSet = AlchemyBase.AlchemyProductSessionStatesSet(Buffer)
    End Function

    Public Function SessionStateRefresh() As Boolean
        ' Same forwarding pattern for the session-state refresh.
        SessionStateRefresh = AlchemyBase.AlchemyProductSessionStatesRefresh
    End Function

    Public Sub ResolveBuffer(ByRef Buffer As String)
        On Error GoTo Errs
        ' Control tags are resolved first, then special tags, exceptions and platform tags. Each
        ' step edits the same ByRef buffer in place, so each later filter sees the output of the
        ' earlier ones.
        AlchemyBase.AlchemyControlTagsResolveAll(Buffer)
        AlchemyBase.AlchemySqlFilterSpecialTags(Buffer)
        AlchemyBase.AlchemySqlFilterExceptions(Buffer)
        AlchemyBase.AlchemySqlFilterPlatformTags(Buffer)
        Exit Sub
Errs:
        ' An error stops the chain at the failing step. The buffer as it stands is shown in the
        ' warning, and because it is ByRef the caller keeps that partly resolved text.
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControltTags.ResolveBuffer", "Error " & Err.Number() & " " & ErrorToString() & vbLf & Buffer)
    End Sub

    Public Sub ResolveBufferSpecific(ByRef Buffer As String, ByRef ControlTagPreFix As String)
        Dim LoopIndex As Integer
        On Error GoTo Errs
        Dim CloseIndex As Integer, Index As Integer, ControlTag As String, NewValue As String
        ' A blank prefix would leave the pattern as plain "{Tag" and match every tag, so it is
        ' refused with a warning and the buffer is left unchanged.
        If ControlTagPreFix = "" Then
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControltTags.ResolveBufferSpecific", "ControlTagPreFix is blank")
        Else
            Index = 1
            Do
                ' Each pass searches from Index onward; when no further "{Tag<prefix>" is found
                ' the sub returns, which is the normal exit.
                Index = InStr(Index, Buffer, "{Tag" & ControlTagPreFix)
                If Index = 0 Then Exit Sub
                ' The closing brace is the first "}" at or after the opening, so the tag text
                ' itself cannot contain "}".
                CloseIndex = InStr(Index, Buffer, "}")
                If CloseIndex = 0 Then
                    ' A tag without a closing brace is only warned about; Index still advances by
                    ' one, so the scan moves past it.
                    AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControltTags.ResolveBufferSpecific", "Invalid Control Tag format missing closing bracket." & vbLf & "Valid format is {" & _
                    ControlTagPreFix & "####=Value}" & vbLf & "Tag is " & Buffer)
                Else
                    ControlTag = Mid$(Buffer, Index, (CloseIndex - Index + 1))

                    ' Mid from position Len("{Tag#") = 5 drops "{Tag" but keeps the closing
                    ' brace ("{TagAB}" gives "AB}"); Find's last argument (True) drops it.
                    NewValue = AlchemyBase.AlchemyControlTagsFind(Mid$(ControlTag, Len("{Tag#")), "", False, True)
                    ' Replace swaps every occurrence of the same tag text at once. With prefix
                    ' "AB" and buffer "a={TagAB1} b={TagAB1}", both copies get the one looked-up
                    ' value in a single pass.
                    Buffer = Replace(Buffer, ControlTag, NewValue)
                End If
                ' Index moves one past the last match start, so the next InStr finds a later tag.
                ' LoopIndex caps the scan at 1001 passes, which bounds it even when replacement
                ' values contain further matching tags.
                LoopIndex = LoopIndex + 1 : Index = Index + 1
            Loop While LoopIndex <= 1000
        End If
        Exit Sub
Errs:
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControltTags.ResolveBufferSpecific", "Error " & Err.Number() & " " & ErrorToString() & vbLf & Buffer)
    End Sub

    Public Sub ResolveAndAdjustSqlBuffer(ByRef SQLcmd As String)
        ' Runs the same four steps as ResolveBuffer in the same order, then AlchemySqlFilterAll.
        ' There is no error handler here, so any exception reaches the caller.
        AlchemyBase.AlchemyControlTagsResolveAll(SQLcmd)
        AlchemyBase.AlchemySqlFilterSpecialTags(SQLcmd)
        AlchemyBase.AlchemySqlFilterExceptions(SQLcmd)
        AlchemyBase.AlchemySqlFilterPlatformTags(SQLcmd)
        AlchemyBase.AlchemySqlFilterAll(SQLcmd)
    End Sub

    Public Function ResolveIncludeFile(ByRef Directory As String, ByRef ProductName As String, ByRef Buffer As String) As Boolean
        ' Thin forward to the base object's include-file handling; all three arguments are passed
        ' ByRef and the Boolean result is returned unchanged.
        ResolveIncludeFile = AlchemyBase.AlchemyProductIncludeFile(Directory, ProductName, Buffer)
    End Function

    Public Sub Add(ByRef Code As String, ByRef Value As Object)
        Dim TwoColumnIndex As Integer
        Dim Index1 As Integer, Index2 As Integer, SubIndex1 As Integer, SubIndex2 As Integer
        Dim CodeHold1 As String = ""
        Dim CodeHold2 As String = ""

        ' Splits the trimmed, upper-cased code at the first "::". "Rate::Max" gives tag "RATE" in
        ' CodeHold2 and column "MAX" in CodeHold1, "A::B::C" gives column "B::C", and without "::"
        ' CodeHold1 stays empty.
        CodeHold2 = UCase(Trim(Code))
        If CodeHold2 <> "" Then
            TwoColumnIndex = InStr(CodeHold2, "::")
            If TwoColumnIndex Then
                CodeHold1 = Mid$(CodeHold2, TwoColumnIndex + Len("::"))
                CodeHold2 = Left$(CodeHold2, TwoColumnIndex - 1)
            End If
        End If

        ' The position, options mode and user-local flag are reset here. _IsUserLocal is set
        ' to True only when the user session search hits.
        _Current = 0
        _CurrentSubIndex = 0
        _UserOptionsMode = False
        _IsUserLocal = False

        Try
            ' The user-session copy is searched only for a logged-on session whose product list
            ' has the same count as the definition and whose current product code matches. Either
            ' mismatch posts a warning, and the global path below handles the add.
            If AlchemyBase.gUserSessionCurrent <> 0 Then
                If mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).LogonDone Then
                    If mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Count <> mdAlchemyThreadShared.curAlchemyDef.ProductCount Then
                        AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & "-User", AlchemyBase.AlchemyProductDescription & vbLf & "Internal error user session product count mismatch " & CodeHold2)
                    ElseIf Not UCase(mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).Code) = UCase(mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).Code) Then
                        AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & "-User", AlchemyBase.AlchemyProductDescription & vbLf & "Internal error user control tag and global fenteno definition indexes do not match" & CodeHold2)
                    Else
                        With mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).ControlTags
                            For Index1 = 1 To .Count
                                ' A tag hit with no column part selects column 1. With a column
                                ' part, only an exact column-code match counts, and a tag whose
                                ' columns don't match lets the scan go on to later tags.
                                If CodeHold2 = .Item(Index1).Code Then
                                    If CodeHold1 = "" Then
                                        _Current = Index1
                                        _CurrentSubIndex = 1
                                        _IsUserLocal = True
                                        GoTo UserSearchDone
                                    Else
                                        For SubIndex1 = 1 To .Item(Index1).Count
                                            If CodeHold1 = .Item(Index1).ColumnItem(SubIndex1).Code Then
                                                _CurrentSubIndex = SubIndex1
                                                _Current = Index1
                                                _IsUserLocal = True
                                                GoTo UserSearchDone
                                            End If
                                        Next SubIndex1
                                    End If
                                End If
                            Next Index1
                        End With
                        If _Current Then
                            With mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent)
                                If .EventIsActive Then
                                    With .Product.Item(AlchemyBase.gProductCurrent).ControlTags.Add
                                        .Code = CodeHold2
                                        .Add(AlchemyBase.xif(CodeHold1.Trim = "", CodeHold2, CodeHold1), Value)
                                    End With
                                End If
                            End With
                        End If
                    End If
                End If
            End If
UserSearchDone:
            ' A user-session hit writes the normalized codes and the value into that session's
            ' copy and returns, leaving the global definition untouched.
            If _Current Then
                With mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).ControlTags
                    .Item(_Current).Code = CodeHold2
                    ' For a plain "TAG" code, CodeHold1 is empty, so the selected column's code is
                    ' set to an empty string.
                    .Item(_Current).ColumnItem(_CurrentSubIndex).Code = CodeHold1
                    .Item(_Current).ColumnItem(_CurrentSubIndex).Value = Value
                End With
                Exit Sub
            End If
        Catch excep As Exception
            ' An exception during the session search is posted with a "-User" suffix, and control
            ' falls through to the global search instead of abandoning the add.
            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & "-User", excep.Message & vbLf & AlchemyBase.AlchemyProductDescription & vbLf & "while search user control tags" & vbLf & "ControlTag=" & CodeHold2)
        End Try

        Try
            With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
                ' Global search: a tag-code hit records _Current even when the column part then
                ' fails to match. _CurrentSubIndex stays 0 as the sign that a new column is
                ' needed, and a later tag with the same code can still replace _Current.
                For Index2 = 1 To .ControlTags.Count
                    If CodeHold2 = .ControlTags.Item(Index2).Code Then
                        _Current = Index2
                        If CodeHold1 = "" Then Exit For
                        For SubIndex2 = 1 To .ControlTags.Item(Index2).Count
                            If CodeHold1 = .ControlTags.Item(Index2).ColumnItem(SubIndex2).Code Then
                                _CurrentSubIndex = SubIndex2
                                _Current = Index2
                                GoTo GlobalSearchDone
                            End If
                        Next SubIndex2
                    End If
                Next Index2
GlobalSearchDone:
                If _Current Then
                    ' Worked cases. For tag "A" with one column, Add("a", v) keeps that column
                    ' (_CurrentSubIndex becomes 1) and overwrites it. Add("A::B", v) on a tag with
                    ' columns C1 and C2 raises Count to 3, grows ColumnItem if Max is passed, and
                    ' uses column 3 coded "B". Add("a", v) on a two-column tag also appends a
                    ' third column, with an empty code.
                    If _CurrentSubIndex = 0 Then
                        If CodeHold1 = "" And .ControlTags.Item(_Current).Count = 1 Then
                        Else
                            .ControlTags.Item(_Current).Count = .ControlTags.Item(_Current).Count + 1
                            If .ControlTags.Item(_Current).Count > .ControlTags.Item(_Current).Max Then
                                .ControlTags.Item(_Current).Max = .ControlTags.Item(_Current).Max + 1
                                ' Column storage grows one slot at a time, with Max tracking the
                                ' allocated size apart from Count, the number in use; ReDim
                                ' Preserve keeps the existing columns.
                                ReDim Preserve mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).ControlTags.Item(_Current).ColumnItem(.ControlTags.Item(_Current).Max)
                            End If
                        End If
                        ' The chosen column is the last one, which after growth is the newly added
                        ' one.
                        _CurrentSubIndex = .ControlTags.Item(_Current).Count
                    End If
                Else
                    ' No tag matched, so a new tag is appended at Count + 1. The tag array grows
                    ' five slots at a time once Count passes Max, so Max can exceed Count.
                    .ControlTags.Count = .ControlTags.Count + 1
                    If .ControlTags.Count > .ControlTags.Max Then
                        .ControlTags.Max = .ControlTags.Max + 5
                        ReDim Preserve .ControlTags.Item(.ControlTags.Max)
                    End If
                    _Current = .ControlTags.Count

                    _CurrentSubIndex = 1
                    ' The new slot's column count is raised by one and the write goes to column 1,
                    ' so a slot that started with no columns ends with exactly one.
                    .ControlTags.Item(_Current).Count = .ControlTags.Item(_Current).Count + 1

                    If .ControlTags.Item(_Current).Count > .ControlTags.Item(_Current).Max Then
                        .ControlTags.Item(_Current).Max = .ControlTags.Item(_Current).Max + 1
                        ReDim Preserve mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).ControlTags.Item(_Current).ColumnItem(.ControlTags.Item(_Current).Max)
                    End If
                End If

                ' Every global path ends here, storing the upper-cased tag code, the column code
                ' (empty for a plain "TAG") and the value; _Current and _CurrentSubIndex are left
                ' pointing at the written column.
                .ControlTags.Item(_Current).Code = CodeHold2
                .ControlTags.Item(_Current).ColumnItem(_CurrentSubIndex).Code = CodeHold1
                .ControlTags.Item(_Current).ColumnItem(_CurrentSubIndex).Value = Value
            End With
        Catch excep As Exception
            ' Global failures are posted with a "-Global" suffix on the method name; Add is a Sub,
            ' so the caller gets no status.
            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & "-Global", excep.Message & vbLf & AlchemyBase.AlchemyProductDescription & vbLf & "while search user control tags" & vbLf & "ControlTag=" & CodeHold2)
        End Try
    End Sub

    ''' <summary>
    ''' Positions the cursor on a control tag and returns False when found, True when not. It
    ''' searches, in order, the logged-on user session's tags, the product's session override list
    ''' and the global definition, and the first hit sets the flags that Code and Value follow.
    ''' </summary>
    Public Function Find(ByRef Code As String) As Boolean
        Dim SubIndex1 As Integer, SubIndex2 As Integer
        Dim KeyHoldUserOverrideSetup As String
        Dim KeyHold1 As String = ""
        Dim KeyHold2 As String = ""
        Dim TwoColumnIndex As Integer

        KeyHoldUserOverrideSetup = ""

        ' Same split as Add: "Date::From" gives tag "DATE" and column "FROM".
        KeyHold2 = UCase(Trim(Code))
        If KeyHold2 <> "" Then
            TwoColumnIndex = InStr(KeyHold2, "::")
            If TwoColumnIndex Then
                KeyHold1 = Mid$(KeyHold2, TwoColumnIndex + Len("::"))
                KeyHold2 = Left$(KeyHold2, TwoColumnIndex - 1)
            End If
        End If

        ' The cursor starts at tag 1, column 1, with every mode flag cleared, so a hit that sets
        ' only _Current reads column 1.
        _Current = 1
        _CurrentSubIndex = 1
        _UserOptionsMode = False
        _OverrideHit = False
        _IsUserLocal = False

        Try
            ' The user-session search is skipped when there is no current session or it is not
            ' logged on. It is also skipped when the session and the definition differ in product
            ' count or current product code, and those two cases post a warning.
            If AlchemyBase.gUserSessionCurrent = 0 Then GoTo ExitPoint
            If Not mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).LogonDone Then GoTo ExitPoint
            If mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Count <> mdAlchemyThreadShared.curAlchemyDef.ProductCount Then
                AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, AlchemyBase.AlchemyProductDescription & vbLf & "Internal error user session product count mismatch " & KeyHold2)
                GoTo ExitPoint
            End If
            If Not UCase(mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).Code) = UCase(mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).Code) Then
                AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, AlchemyBase.AlchemyProductDescription & vbLf & "Internal error user control tag and global fenteno definition indexes do not match" & KeyHold2)
                GoTo ExitPoint
            End If
            With mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).ControlTags
                For SubIndex1 = 1 To .Count
                    If KeyHold2 = .Item(SubIndex1).Code Then
                        ' A plain "TAG" hit in the session list leaves _CurrentSubIndex at 1.
                        If KeyHold1 = "" Then
                            _Current = SubIndex1
                            _IsUserLocal = True
                            Find = False
                            Exit Function
                        Else
                            For SubIndex2 = 1 To .Item(SubIndex1).Count
                                If KeyHold1 = .Item(SubIndex1).ColumnItem(SubIndex2).Code Then
                                    _CurrentSubIndex = SubIndex2
                                    _Current = SubIndex1
                                    _IsUserLocal = True
                                    Find = False
                                    Exit Function
                                End If
                            Next SubIndex2
                        End If
                    End If
                Next SubIndex1
            End With
        Catch excep As Exception
            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, excep.Message & vbLf & AlchemyBase.AlchemyProductDescription & vbLf & "while search user control tags" & vbLf & "ControlTag=" & KeyHold2)
        End Try

ExitPoint:
        With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            If .ControlTags.SessionOverride.Count Then
                ' Override entries are compared with the whole trimmed, upper-cased code including
                ' any "::" part, so "date::from" matches an override coded "DATE::FROM" but not
                ' one coded "DATE".
                KeyHoldUserOverrideSetup = UCase(Trim(Code))
                For SubIndex1 = 1 To .ControlTags.SessionOverride.Count
                    If .ControlTags.SessionOverride.Item(SubIndex1).Code = KeyHoldUserOverrideSetup Then
                        _OverrideHit = True
                        _Current = SubIndex1
                        Find = False
                        Exit Function
                    End If
                Next SubIndex1
            End If

            ' With no global tags, Find returns True and leaves _Current at 1, which Eof treats as
            ' past the end since 1 > 0.
            If .ControlTags.Count <= 0 Then Find = True : Exit Function

            ' An empty trimmed code skips the global search; Find then returns the Boolean default
            ' False with _Current still 1.
            If KeyHold2 <> "" Then
                For SubIndex1 = 1 To .ControlTags.Count
                    If KeyHold2 = .ControlTags.Item(SubIndex1).Code Then
                        ' When no column matches inside a matching tag, the loop moves on to later
                        ' tags with the same code before giving up.
                        If KeyHold1 <> "" Then
                            For SubIndex2 = 1 To .ControlTags.Item(SubIndex1).Count
                                If KeyHold1 = .ControlTags.Item(SubIndex1).ColumnItem(SubIndex2).Code Then
                                    _CurrentSubIndex = SubIndex2
                                    _Current = SubIndex1
                                    Find = False
                                    Exit Function
                                End If
                            Next SubIndex2
                        Else
                            _Current = SubIndex1
                            Find = False
                            Exit Function
                        End If
                    End If
                Next SubIndex1
                ' Not found: _Current is parked at Count + 1, so Eof returns True and a MoveNext
                ' loop does not start.
                Find = True : _Current = .ControlTags.Count + 1
            End If
        End With
    End Function

    Public Function UserOptionsSet(ByVal index As Short, ByVal Value As Boolean) As Boolean
        Dim Count1 As Integer
        ' With a session list present and both a current session and product selected, the option
        ' is stored as "Y" or "N" at character position index of that product's UserOptions
        ' string. Otherwise column 1 of the global tag "USEROPTION" plus the index is set to "1"
        ' or "0". Returns False when written, True when no such global tag exists.
        If Not mdAlchemyThreadShared.curUserSession Is Nothing AndAlso (AlchemyBase.gUserSessionCurrent <> 0 And AlchemyBase.gProductCurrent <> 0) Then
            With mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent)
                If Value Then
                    Mid(.UserOptions, index, 1) = "Y"
                Else
                    Mid(.UserOptions, index, 1) = "N"
                End If
            End With
            UserOptionsSet = False
            Exit Function
        End If
        With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            For Count1 = 1 To .ControlTags.Count
                ' Format(index, "00") pads to at least two digits, so 5 gives "USEROPTION05",
                ' while 123 gives "USEROPTION123" and can only match a three-digit code.
                If "USEROPTION" & Format(index, "00") = .ControlTags.Item(Count1).Code Then
                    If Value Then
                        .ControlTags.Item(Count1).ColumnItem(1).Value = "1"
                    Else
                        .ControlTags.Item(Count1).ColumnItem(1).Value = "0"
                    End If
                    UserOptionsSet = False
                    Exit Function
                End If
            Next Count1
        End With
        UserOptionsSet = True
    End Function

    ''' <summary>
    ''' Positions the cursor for user-option iteration. An index above 0 matches exactly
    ''' ("USEROPTION05", or "USEROPTIONGROUP05" when Groups is set). An index of 0 or less takes
    ''' the first tag whose code is the key followed by two digits. Returns False when found and
    ''' True when not found, with _Current at Count + 1.
    ''' </summary>
    Public Function FindUserOptions(ByVal index As Short, Optional ByVal Groups As Boolean = False) As Boolean
        Dim Count1 As Integer
        _Current = 1
        ' Only the global definition is searched. _OverrideHit and _IsUserLocal are not cleared,
        ' so whatever an earlier Find left there still steers Code and Value.
        _UserOptionsMode = True
        If Groups Then
            _UserOptionsKey = "USEROPTIONGROUP"
        Else
            _UserOptionsKey = "USEROPTION"
        End If
        With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            If index > 0 Then
                For Count1 = 1 To .ControlTags.Count
                    If _UserOptionsKey & Format(index, "00") = .ControlTags.Item(Count1).Code Then
                        _Current = Count1
                        FindUserOptions = False
                        Exit Function
                    End If
                Next Count1
                _Current = .ControlTags.Count + 1
                FindUserOptions = True
            Else
                For Count1 = 1 To .ControlTags.Count
                    ' Same match as MoveNext: the key followed by exactly two digits, so with
                    ' the key "USEROPTION" a "USEROPTIONGROUP.." tag is not a hit here.
                    If .ControlTags.Item(Count1).Code Like _UserOptionsKey & "##" Then
                        _Current = Count1
                        FindUserOptions = False
                        Exit Function
                    End If
                Next Count1
                _Current = .ControlTags.Count + 1
                FindUserOptions = True
            End If
        End With
    End Function

    Public Function Eof() As Boolean
        With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            ' Compares against the global tag count in every mode, including after a user-session
            ' or override hit, where _Current indexes a different list.
            Eof = _Current > .ControlTags.Count
        End With
    End Function

    Public Sub MoveNext()
        Dim Index As Integer
        With mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            ' In user-options mode, the cursor jumps to the next tag after _Current whose code is
            ' the key plus exactly two digits, or to Count + 1 when none remains; otherwise it
            ' advances by one. With tags USEROPTION01, TITLE and USEROPTION02 and _Current at 1,
            ' the next position is 3.
            If _UserOptionsMode Then
                ' When _Current is already at or past the last tag, the scan is skipped and the
                ' cursor goes straight to Count + 1.
                If _Current < .ControlTags.Count Then
                    For Index = _Current + 1 To .ControlTags.Count
                        If .ControlTags.Item(Index).Code Like _UserOptionsKey & "##" Then
                            _Current = Index
                            Exit Sub
                        End If
                    Next Index
                End If
                _Current = .ControlTags.Count + 1
            Else
                _Current = _Current + 1
            End If
        End With
    End Sub

    Public Sub LangConvertSet(ByRef LanguageIndex0to15 As csEngineConstants.LS_LANGUAGE)
        ' Stores the language index on the current product's conversion settings without checking
        ' its range.
        mdAlchemyThreadShared.curAlchemyDef.Product(AlchemyBase.gProductCurrent).Conversions.LanguageIndex = LanguageIndex0to15
    End Sub

    Public Function LangConvert(ByVal Code As String, ByVal Value As String, Optional ByRef ConvertToEnglish As Boolean = False) As String
        Dim ConvIndex As Short, Buffer As String

        Buffer = ""
        LangConvert = Value
        ' AlchemyConvFindIndex returns True for an unknown code, and the input value is then
        ' returned unchanged. On a hit, the converted text left in Buffer is returned, in the
        ' direction ConvertToEnglish picks; the converters' own Boolean results are not used.
        If AlchemyBase.AlchemyConvFindIndex(Code, ConvIndex) Then
            'will post the warning
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.LangConvert", "Language conversion Code not found " & Code)
        Else
            If ConvertToEnglish Then
                AlchemyBase.AlchemyConvDatabaseCodeEnglish(ConvIndex, Value, Buffer)
                LangConvert = Buffer
            Else
                AlchemyBase.AlchemyConvDatabaseCodeFromUserLocal(ConvIndex, Value, Buffer)
                LangConvert = Buffer
            End If
        End If
    End Function

    Public Function LangConvertCheck(ByVal Code As String, ByVal Value As String, ByRef ConvertedValue As String, Optional ByRef ConvertToEnglish As Boolean = False) As Boolean
        Dim ConvIndex As Short

        ' ConvertedValue is preset to the input, so it still holds it when the code is unknown.
        ' The function returns True in that case and otherwise returns the converter's own result,
        ' while the converter writes ConvertedValue.
        ConvertedValue = Value
        If AlchemyBase.AlchemyConvFindIndex(Code, ConvIndex) Then
            'will post the warning
            LangConvertCheck = True
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.LangConvertCheck", "Language conversion Code not found " & Code)
        Else
            If ConvertToEnglish Then
                LangConvertCheck = AlchemyBase.AlchemyConvDatabaseCodeEnglish(ConvIndex, Value, ConvertedValue)
            Else
                LangConvertCheck = AlchemyBase.AlchemyConvDatabaseCodeFromUserLocal(ConvIndex, Value, ConvertedValue)
            End If
        End If
    End Function

    ''Definition Modification Control Tags

    Public Sub DefinitionModifyTableTreeLocation(ByRef Value As String)
        ' Thin forward to the base object's table-hierarchy setter; the value is passed ByRef.
        AlchemyBase.AlchemyProductModifyTableHierachyInsertAtSet(Value)
    End Sub

    Public Function DefinitionModifyTableTreeAdd(ByRef TableInternalCode As String, ByRef Description As String, ByRef FilterGroup As String, Optional ByRef AdjustLevelUp As Short = 0) As Boolean
        ' Forwards all four arguments, with AdjustLevelUp defaulting to 0, and returns the base
        ' result.
        DefinitionModifyTableTreeAdd = AlchemyBase.AlchemyProductModifyTableTreeAdd(TableInternalCode, Description, FilterGroup, AdjustLevelUp)
    End Function

    Public Sub DefinitionModifyTableStart()
        ' Forwards to the base object with no arguments.
        AlchemyBase.AlchemyProductModifyTableStart()
    End Sub

    Public Function DefinitionModifyTableAdd(ByRef InternalCode As String, ByRef UserCode As String, ByRef TableName As String, ByRef Description As String, ByRef FilterGroup As String, Optional ByRef WhereClauseRoot As String = "", Optional ByRef WhereClause As String = "", Optional ByRef JoinClause As String = "", Optional ByRef OrderByClause As String = "", Optional ByRef ControlTagSection As String = "", Optional ByRef AllowForNulls As String = "", Optional ByRef Level As Short = 0) As String
        ' The three trailing empty strings fill base-method parameters that this wrapper does not
        ' expose.
        DefinitionModifyTableAdd = AlchemyBase.AlchemyProductModifyTableAdd(InternalCode, UserCode, TableName, Description, FilterGroup, WhereClauseRoot, WhereClause, JoinClause, OrderByClause, ControlTagSection, AllowForNulls, Level, "", "", "")
    End Function

    Public Function DefinitionModifyTableExecute(Optional ByRef NoFieldPresentMode As Boolean = False) As Boolean
        ' Forwards the mode flag, False by default, and returns the base result unchanged.
        DefinitionModifyTableExecute = AlchemyBase.AlchemyProductModifyTableExecute(NoFieldPresentMode)
    End Function

    Public Function DefinitionModifyTableFieldInsert(ByRef TableInternalCode As String, ByRef InsertBeforeFieldInternalCode As String, ByRef InternalCode As String, ByRef FieldName As String, ByRef Description As String, ByRef VbTypeKeyWord As String, ByRef SQLType As String, ByRef Length As Double, Optional ByRef SelectRange As String = "Range", Optional ByRef IsMandatory As String = "", Optional ByRef Filter As String = "", Optional ByRef Lookup As String = "", Optional ByRef JoinClause As String = "", Optional ByRef ConvAndCheck As String = "", Optional ByRef ExtendedDescr As String = "") As String
        ' The four trailing empty strings fill base-method parameters that this wrapper does not
        ' expose.
        DefinitionModifyTableFieldInsert = AlchemyBase.AlchemyProductModifyTableFieldInsert(TableInternalCode, InsertBeforeFieldInternalCode, InternalCode, FieldName, Description, VbTypeKeyWord, SQLType, Length, SelectRange, IsMandatory, Filter, Lookup, JoinClause, ConvAndCheck, ExtendedDescr, "", "", "", "")
    End Function

    Public Function DefinitionModifyTableFieldAdd(ByRef InternalCode As String, ByRef FieldName As String, ByRef Description As String, ByRef VbTypeKeyWord As String, ByRef SQLType As String, ByRef Length As Double, Optional ByRef SelectRange As String = "Range", Optional ByRef IsMandatory As String = "", Optional ByRef Filter As String = "", Optional ByRef Lookup As String = "", Optional ByRef JoinClause As String = "", Optional ByRef ConvAndCheck As String = "", Optional ByRef ExtendedDescr As String = "") As String
        ' Same as the insert wrapper minus the table and insert-before codes; four trailing empty
        ' strings fill the unexposed parameters.
        DefinitionModifyTableFieldAdd = AlchemyBase.AlchemyProductModifyTableFieldAdd(InternalCode, FieldName, Description, VbTypeKeyWord, SQLType, Length, SelectRange, IsMandatory, Filter, Lookup, JoinClause, ConvAndCheck, ExtendedDescr, "", "", "", "")
    End Function

    Public Sub DefinitionModifyReSync()
        ' Forwards the resync request to the base object.
        AlchemyBase.AlchemyProductModifyReSync()
    End Sub

    ''Connection Pool Control Tags

    Public Function ConnectionPoolAdd(ByVal Provider As String, ByVal ConnectionString As String, Optional ByRef Engine As csEngineConstants.LS_CONNECTION = csEngineConstants.LS_CONNECTION.IS_NONE, Optional ByRef TimeOut As Integer = 0) As Short
        On Error GoTo Errs
        ' Returns the base object's pool result; any runtime error is posted with its number and
        ' text, and 0 is returned.
        ConnectionPoolAdd = AlchemyBase.AlchemyConnectionPoolAdd(Provider, ConnectionString, Engine, TimeOut)
        Exit Function
Errs:
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.ConnectionPoolAdd", "Error " & Err.Number() & " " & ErrorToString())
        ConnectionPoolAdd = 0
    End Function

    Public Function ConnectionPoolDelete(ByVal ConnectionID As Short) As Boolean
        ' Forwards the ID and returns the base result unchanged.
        ConnectionPoolDelete = AlchemyBase.AlchemyConnectionPoolDelete(ConnectionID)
    End Function

    Public Function ConnectionPoolObjectGet(ByVal ConnectionID As Short, ByRef ConObject As Object) As Boolean
        Dim Conn As csConnectionDetails

        Try
            ' ConObject is cleared first, so a failure leaves it Nothing. On success it receives a
            ' new wrapper built from the pool entry's details and the function returns False; any
            ' exception returns True.
            ConObject = Nothing
            Conn = AlchemyBase.AlchemyConnectionPoolGetDetails(ConnectionID)
            Dim NewConnection As New csCompatibleComAdoDbConnection(Conn)
            ConObject = NewConnection
            ConnectionPoolObjectGet = False
        Catch Excep As Exception
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.ConnectionPoolObjectGet", Excep.Message)
            ConnectionPoolObjectGet = True
        End Try
    End Function

    Public Function ConnectionPoolObjectGet2(ByVal ConnectionID As Short) As csCompatibleComAdoDbConnection
        Dim Conn As csConnectionDetails

        Try
            ' Same lookup as ConnectionPoolObjectGet, but the new wrapper is returned directly, or
            ' Nothing after a warning.
            Conn = AlchemyBase.AlchemyConnectionPoolGetDetails(ConnectionID)
            Dim NewConnection As New csCompatibleComAdoDbConnection(Conn)
            Return NewConnection
        Catch Excep As Exception
            AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.ConnectionPoolObjectGet2", Excep.Message)
            Return Nothing
        End Try
    End Function

    Public Sub ConnectionPoolOff()
        On Error GoTo Errs
        ' Forwards the pool shutdown; a runtime error is posted rather than raised.
        AlchemyBase.AlchemyConnectionPoolOff()
        Exit Sub
Errs:
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyControlTags.ConnectionPoolOff", "Error " & Err.Number() & " " & ErrorToString())
    End Sub

    Public Function ConnectionPoolActive() As Boolean
        ' Returns the base object's pool-active flag unchanged.
        ConnectionPoolActive = AlchemyBase.AlchemyConnectionPoolActive
    End Function

    Public Function ConnectionPoolActiveID() As Short
        ' Passes False as the base method's only argument.
        ConnectionPoolActiveID = AlchemyBase.AlchemyConnectionPoolActiveID(False)
    End Function

    Public Function ConnectionPoolIndexSet(ByVal ConnectionID As Short, Optional ByRef AutoRelease As Boolean = True) As Boolean
        ' AutoRelease defaults to True and is forwarded with the ID.
        ConnectionPoolIndexSet = AlchemyBase.AlchemyConnectionPoolIndexSet(ConnectionID, AutoRelease)
    End Function

    ''Connection Control Tags
    Public Function ConnectionOpenRecordSet(ByVal SQLcmd As String, Optional ByRef CommitRequired As Boolean = False, Optional ByRef CursorType As Integer = 0, Optional ByRef MaxRecords As Integer = 0, Optional ByRef LockType As Integer = 0, Optional ByRef CursorLocation As Integer = 0, Optional ByRef ForceDisconnectedRecordSet As Boolean = True) As csCompatibleComAdoDbRecordSet
        Dim RS1 As System.Data.IDataReader = Nothing
        ' With the pool active, the reader is opened on the current pool entry's ADO.NET
        ' connection and the pool's auto-release runs right after. Otherwise the engine connection
        ' at the product's connection index is used. Either way the reader is wrapped in a
        ' record-set object.
        If AlchemyBase.AlchemyConnectionPoolActive() Then
            AlchemyBase.Engine.Connection.OpenIDataReaderWithConObject(AlchemyBase.AlchemyConnectionPoolObjectCurrent(-1, csAlchemyBase.LS_CONNECTION_POOL_OBJECT.IS_ADO_NET_CONNECTION), RS1, SQLcmd)
            AlchemyBase.AlchemyConnectionPoolAutoRelease()
        Else
            AlchemyBase.Engine.Connection.OpenIDataReader(AlchemyBase.AlchemyConnectionIndex, RS1, SQLcmd, False)
        End If
        Return New csCompatibleComAdoDbRecordSet(RS1)
    End Function

    Public Function ConnectionExecute(ByVal SQLcmd As String, Optional ByRef CommitRequired As Boolean = False, Optional ByRef Options As Integer = -1) As Integer
        ' The pool path runs on the current pool entry's command object and passes CommitRequired
        ' through; the non-pool path uses the engine connection at the product's connection index.
        ' The function returns 0 in both cases.
        If AlchemyBase.AlchemyConnectionPoolActive() Then
            AlchemyBase.Engine.Connection.ExecuteIDbCommandWithObject(AlchemyBase.AlchemyConnectionPoolObjectCurrent(-1, csAlchemyBase.LS_CONNECTION_POOL_OBJECT.IS_ADO_NET_COMMAND), SQLcmd, CommitRequired)
            AlchemyBase.AlchemyConnectionPoolAutoRelease()
        Else
            AlchemyBase.Engine.Connection.ExecuteIDbCommand(AlchemyBase.AlchemyConnectionIndex, SQLcmd, False, True)
        End If
        ConnectionExecute = 0
    End Function

    Public Function ConnectionGetObject() As csCompatibleComAdoDbConnection
        Try
            ' Builds a wrapper from the pool details fetched with -1; any exception yields Nothing
            ' with no warning, unlike ConnectionPoolObjectGet2.
            Dim ConnAdoNet As csConnectionDetails = AlchemyBase.AlchemyConnectionPoolGetDetails(-1)
            Dim NewConnection As New csCompatibleComAdoDbConnection(ConnAdoNet)
            Return NewConnection
        Catch Excep As Exception
            Return Nothing
        End Try
    End Function

    ''Special tags
    Public Function IncludeFileExecute(ByVal FileName As String) As Boolean
        Try
            Dim Buffer As String
            ' Returns True for a blank name, for any exception and when the include step returns
            ' False; otherwise it returns the result of running the filled buffer through the
            ' control-tag SQL step.
            If Trim$(FileName) = "" Then
                Return True
            Else
                ' The file is requested as an "{IncludeFile} name" line with the name trimmed,
                ' passed ByRef with the current product's include directory and description.
                Buffer = "{IncludeFile} " & Trim$(FileName)
                ' The untrimmed name is logged only when engine logging is on.
                If AlchemyBase.Engine.Debug.Logging Then
                    AlchemyBase.Engine.Debug.Log("oAlchemyControlTags.IncludeFileExecute", FileName)
                End If
                If AlchemyBase.AlchemyProductIncludeFile(AlchemyBase.AlchemyProductIncludeFileDirectory(AlchemyBase.gProductCurrent), AlchemyBase.AlchemyProductDesc, Buffer) Then
                    Return AlchemyBase.AlchemyControlTagsProductControlTagsSql(Buffer)
                Else
                    Return True
                End If
            End If
        Catch excep As Exception
            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, excep.Message & vbLf & FileName)
            Return True
        End Try
    End Function

    Public Function TransMes(ByVal Buffer As String, Optional ByVal p1 As String = "~", Optional ByVal p2 As String = "~", Optional ByVal P3 As String = "~", Optional ByVal P4 As String = "~") As String
        ' Only text starting with "@" goes to the product's message translation, with up to four
        ' parameters that default to "~"; any other text is returned as is.
        If Left$(Buffer, 1) = "@" Then
            TransMes = AlchemyBase.AlchemyProductTransMes(Buffer, False, p1, p2, P3, P4)
        Else
            TransMes = Buffer
        End If
    End Function

    Public ReadOnly Property UserToken() As String
        Get
            Dim TheUserSession As Integer

            UserToken = ""
            ' Returns "" unless the shared session list exists and has entries, a current session
            ' is selected and that session is active; then it returns the session's
            ' data-link-specific token.
            If Not mdAlchemyThreadShared.curUserSession Is Nothing Then
                TheUserSession = AlchemyBase.gUserSessionCurrent
                If mdAlchemyThreadShared.curUserSession.Count > 0 And TheUserSession > 0 Then
                    If mdAlchemyThreadShared.curUserSession.Item(TheUserSession).Active Then
                        UserToken = mdAlchemyThreadShared.curUserSession.Item(TheUserSession).UserTokenDataLinkSpecific
                    End If
                End If
            End If
        End Get
    End Property

    Public Property UserID() As String
        Set(ByVal Value As String)
            Try
                ' The setter silently ignores any failure, such as no current session or product,
                ' and the getter returns "" instead of raising.
                mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).Mapping.UserID = Value
            Catch
            End Try
        End Set
        Get
            Try
                UserID = mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).Mapping.UserID
            Catch
                UserID = ""
            End Try
        End Get
    End Property

    Public Property UserName() As String
        Set(ByVal Value As String)
            Try
                ' Same pattern for the mapped user name of the current session and product.
                mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).Mapping.UserName = Value
            Catch
            End Try
        End Set
        Get
            Try
                Return mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).Mapping.UserName
            Catch
                Return ""
            End Try
        End Get
    End Property

    Public Property UserSecurity() As Boolean
        Set(ByVal Value As Boolean)
            Try
                ' SecurityEnabled sits on the session product's mapping; write failures are
                ' ignored and reads give False.
                mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).Mapping.SecurityEnabled = Value
            Catch
            End Try
        End Set
        Get
            Try
                Return mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).Mapping.SecurityEnabled
            Catch
                Return False
            End Try
        End Get
    End Property

    Public Property UserAccessDenied() As Boolean
        Set(ByVal Value As Boolean)
            Try
                ' AccessDenied sits on the session product itself rather than its mapping; write
                ' failures are ignored and reads give False.
                mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).AccessDenied = Value
            Catch
            End Try
        End Set
        Get
            Try
                Return mdAlchemyThreadShared.curUserSession.Item(AlchemyBase.gUserSessionCurrent).Product.Item(AlchemyBase.gProductCurrent).AccessDenied
            Catch
                Return False
            End Try
        End Get
    End Property

End Class

' Hosts a rich-text SQL editor, a spread grid for query output and a set of menus, sharing state
' with the clsCommon object passed to the constructor. Dropping tree nodes on the editor builds
' query text: a table node yields a full SELECT skeleton with filter clauses, and a field node
' yields a single code-path reference; both are inserted through the clipboard and Paste. Running
' queries and showing results are left to clsCommon. This control keeps the page handle and page
' number received in DoPaging, fetches the next or previous page through the engine's PageGet, and
' hands the rows back to clsCommon.DisplaySQLResults. Load, Enter, TextChanged and a table drop
' re-register Me and Me.Controls with clsCommon, so its later calls reach this instance's status
' strip and split container.
Imports Agora.Engine
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType

Public Class UCSQLEditor
    ''' <summary>
    ''' Page number of the current paged result; 0 marks no active paging, and both NextPage and
    ''' PreviousPage refuse to request a page while it is 0.
    ''' </summary>
    Private mPageNo As Integer
    ''' <summary>
    ''' Engine handle for the open paged result; an empty string means none is open, and
    ''' PageCloseHandle then returns without calling the engine.
    ''' </summary>
    Private mPageHandle As String
    ''' <summary>
    ''' The same object is also stored in clsCommonEvents; this field is used for calls, the
    ''' WithEvents one lets UpdateShowParams handle ShowParamsChange.
    ''' </summary>
    Dim clsCommon As clsCommon
    ''' <summary>
    ''' Last caret position other than 0, kept up to date by EditCtrl_SelectionChanged.
    ''' </summary>
    Dim OriginalSelStart As Integer = 0
    Private WithEvents clsCommonEvents As clsCommon

    ''' <summary>
    ''' classobj is assigned late-bound, so an object that is not a clsCommon fails with a cast
    ''' error here, before any control exists.
    ''' </summary>
    Public Sub New(ByVal classobj As Object)
        Me.clsCommon = classobj

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        clsCommonEvents = Me.clsCommon
    End Sub

    ''' <summary>
    ''' Called with a result set to sync the navigation toolbar. For page 2 of an active paging set
    ''' that is not the last page, both buttons are enabled and the label reads "Page 2"; on page 1
    ''' only Next is enabled. When paging is inactive, mPageNo drops to 0 but mPageHandle keeps its
    ''' previous value, and the 0 is enough to block both navigation methods.
    ''' </summary>
    Public Sub DoPaging(ByVal rs As csDtoRecordSet)
        Try
            If rs.Page.Active Then
                navigateToolbar.Visible = True
                mPageNo = rs.Page.No
                mPageHandle = rs.Page.Handle
                cmPageNext.Enabled = Not rs.Page.LastPage
                cmPagePrevious.Enabled = rs.Page.No > 1
                cmPageLbl.Text = "Page " & rs.Page.No
            Else
                navigateToolbar.Visible = False
                mPageNo = 0
                cmPageNext.Enabled = False
                cmPagePrevious.Enabled = False
                cmPageLbl.Text = "Page --"
            End If
        Catch ex As Exception
            ' Err.Description reflects the exception just caught, so the message box shows its
            ' text.
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try
    End Sub

    ''' <summary>
    ''' Only the buttons change; mPageNo and mPageHandle stay as they are, so NextPage and
    ''' PreviousPage can still be called directly.
    ''' </summary>
    Public Sub DisablePagingButtons()
        cmPageNext.Enabled = False
        cmPagePrevious.Enabled = False
    End Sub

    ''' <summary>
    ''' Finds the output grid and status strip in the control collection that clsCommon holds, not
    ''' in this control's own fields. The grid is taken as the first control in a split container's
    ''' second panel. It then asks the engine for page mPageNo + 1 and shows the rows through
    ''' clsCommon.DisplaySQLResults.
    ''' </summary>
    Public Sub NextPage()
        Try
            Dim fpout As FpSpread
            Dim fpoutctrl As Object
            Dim CtrlstatusStrip As Object
            Dim c As Control
            Dim HasMorePages As Boolean
            ' Matching is by lowercase type name, and the per-control Try skips any control where
            ' the Panel2 lookup fails; if no split container is found, fpout stays Nothing.
            For Each c In Me.clsCommon.pSQLEditorFormControls
                Try

                    Select Case LCase(TypeName(c))
                        Case Is = "statusstrip"
                            CtrlstatusStrip = c
                        Case Is = "splitcontainer"
                            fpoutctrl = c
                            fpout = fpoutctrl.Panel2.Controls.item(0)
                    End Select
                Catch
                End Try
            Next c
            ' Nothing has been paged yet, or paging was turned off by DoPaging, so there is no
            ' page to advance from.
            If mPageHandle = "" Or mPageNo = 0 Then
                MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@PAGE_DAT_NRDY%", mPageNo), MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' Disabled before the engine call so that a second click cannot send another request;
            ' this method never enables it again.
            cmPageNext.Enabled = False
            Dim rs As csDtoRecordSet
            Dim fb As csDtoQueryFeedBackList
            ' PageGet returns its feedback and fills rs and HasMorePages through by-reference
            ' arguments.
            fb = Me.clsCommon.poAgora.Fenteno.Query.PageGet(mPageHandle, mPageNo + 1, rs, HasMorePages)
            ' Any feedback item counts as failure: each user and developer message is shown, and
            ' no rows are displayed.
            If Not fb.Item Is Nothing Then
                For i As Int16 = 0 To UBound(fb.Item, 1) Step 1
                    MsgBox(fb.Item(i).UserMessage & vbLf & fb.Item(i).DeveloperMessage)
                Next
                cmPageNext.Enabled = False
                Exit Sub
            End If
            ' Rows are displayed only when the engine reports HasMorePages; otherwise a message is
            ' shown that includes the current page number. mPageNo itself is not changed here, so
            ' it is set only through DoPaging.
            If HasMorePages Then
                Me.clsCommon.DisplaySQLResults(rs, fpout, CtrlstatusStrip, True)
            Else
                MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@PAGE_DAT_NRDY%", mPageNo), MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            Me.clsCommon.poAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors NextPage but requests page mPageNo - 1. For example, on page 3 it asks for page 2.
    ''' </summary>
    Public Sub PreviousPage()
        Try
            Dim fpout As FpSpread
            Dim fpoutctrl As Object
            Dim CtrlstatusStrip As Object
            Dim c As Control
            Dim HasMorePages As Boolean

            For Each c In Me.clsCommon.pSQLEditorFormControls
                Try
                    Select Case LCase(TypeName(c))
                        Case Is = "statusstrip"
                            CtrlstatusStrip = c
                        Case Is = "splitcontainer"
                            fpoutctrl = c
                            fpout = fpoutctrl.Panel2.Controls.item(0)
                    End Select
                Catch
                End Try
            Next c
            ' A page number of 1 or less has no earlier page, so page 1 is rejected in the same
            ' way as an inactive state.
            If mPageHandle = "" Or mPageNo <= 1 Then
                MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@PAGE_DAT_NRDY%", mPageNo), MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' Disabled for the same reason as Next in NextPage, and it is not re-enabled in this
            ' method either.
            cmPagePrevious.Enabled = False
            Dim rs As csDtoRecordSet
            Dim fb As csDtoQueryFeedBackList
            fb = Me.clsCommon.poAgora.Fenteno.Query.PageGet(mPageHandle, mPageNo - 1, rs, HasMorePages)
            If Not fb.Item Is Nothing Then
                For i As Int16 = 0 To UBound(fb.Item, 1) Step 1
                    MsgBox(fb.Item(i).UserMessage & vbLf & fb.Item(i).DeveloperMessage)
                Next
                cmPagePrevious.Enabled = False
                Exit Sub
            End If

            If HasMorePages Then
                Me.clsCommon.DisplaySQLResults(rs, fpout, CtrlstatusStrip, True)
            Else
                MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@PAGE_DAT_NRDY%", mPageNo), MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            Me.clsCommon.poAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Releases the engine's paged result. The local page state is cleared after any feedback has
    ''' been shown, even when the feedback reports problems; if the engine call throws, both fields
    ''' keep their values.
    ''' </summary>
    Public Sub PageCloseHandle()
        If mPageHandle = "" Then Exit Sub
        Try
            Dim fb As csDtoQueryFeedBackList
            fb = Me.clsCommon.poAgora.Fenteno.Query.PageHandleClose(mPageHandle)
            If Not fb.Item Is Nothing Then
                For i As Int16 = 0 To UBound(fb.Item, 1) Step 1
                    MsgBox(fb.Item(i).UserMessage & vbLf & fb.Item(i).DeveloperMessage)
                Next
            End If
            mPageHandle = ""
            mPageNo = 0
        Catch ex As Exception
            Me.clsCommon.poAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmPageNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPageNext.Click
        NextPage()
    End Sub
    Private Sub cmPagePrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPagePrevious.Click
        PreviousPage()
    End Sub

    Private Sub mnuEditCtrlCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCtrlCopy.Click
        EditCtrl.Copy()
    End Sub

    Private Sub mnuEditCtrlCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCtrlCut.Click
        EditCtrl.Cut()
    End Sub

    Private Sub mnuEditCtrlPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCtrlPaste.Click
        EditCtrl.Paste()
    End Sub
    ''' <summary>
    ''' Inserts xstr at the caret by replacing the clipboard contents and pasting. The user's
    ''' clipboard is therefore overwritten.
    ''' </summary>
    Public Sub EditCtrlSetText(ByVal xstr As String)
        Try 'Set the text into the control
            Dim xclip As String = ""
            Clipboard.Clear()
            ' A comma is appended when "FROM" occurs at or after the caret and "SELECT" occurs at
            ' or before it, in any case. For example, in "SELECT  FROM t" with the caret at 7,
            ' FROM is found at 9 and SELECT at 1, so a comma follows. A caret at 0 is not a valid
            ' InStr start and throws, which sends control to the Catch.
            If InStr(EditCtrl.SelectionStart, UCase(EditCtrl.Text), "FROM") <> 0 And InStrRev(UCase(EditCtrl.Text), "SELECT", EditCtrl.SelectionStart) <> 0 Then
                xstr = xstr & ","
            End If
            Clipboard.SetText(xstr, TextDataFormat.UnicodeText)
            EditCtrl.Paste()
        Catch ex As Exception
            ' Fallback path: the same text is pasted without the comma check.
            Clipboard.SetText(xstr, TextDataFormat.UnicodeText)
            EditCtrl.Paste()
        End Try
    End Sub
    ''' <summary>
    ''' Any exception from reading the control yields an empty string rather than propagating.
    ''' </summary>
    Public Function EditCtrlGetText() As String
        Try
            Return EditCtrl.Text
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Sub EditCtrlClearText()
        Try
            EditCtrl.Clear()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handles a tree node dropped on the editor. Its Tag must be a clsNodeProperties. Category 10
    ''' or 0 replaces the editor text with a generated SELECT for the table. Category 20, 35 or 50
    ''' inserts a single field reference at the caret. Any other category inserts nothing.
    ''' </summary>
    Private Sub EditCtrl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles EditCtrl.DragDrop
        Dim xclip As String
        Dim i As Integer
        Dim tableStr As String = ""
        Dim filterstr As String = ""
        Dim defaultfiltervalue As String = ""
        Dim defaultfiltervalues As csDtoRecordSet
        Dim trvnode As clsNodeProperties = New clsNodeProperties()
        Dim fields As csDtoFieldList

        Dim fb As csDtoQueryFeedBackList
        tableStr = "" : filterstr = ""

        Try 'Set the text into the control
            If e.Effect = DragDropEffects.None Then
                Exit Sub
            End If
            ' A drop whose data is not a TreeNode, or whose Tag is not a clsNodeProperties, throws
            ' here and is reported by the Catch at the end.
            trvnode = CType(CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode).Tag, clsNodeProperties)

            ' Mandatory filter fields are fetched for clsCommon.pQuery, not for the dropped node.
            ' They are attached to the node whenever a feedback object comes back, whatever items
            ' it holds.
            fb = Me.clsCommon.poAgora.Fenteno.Query.MandatoryFiltersGet(Me.clsCommon.pQuery, False, fields)
            If Not fb Is Nothing Then
                trvnode.MandatoryFields = fields
                ' Cleared so that the table branch reads the list only through
                ' trvnode.MandatoryFields.
                fields = Nothing
            End If
            xclip = ""
            Select Case trvnode.Category

                Case 10, 0
                    ' Non-blank text is replaced only after the user confirms; answering No
                    ' cancels the drop and leaves the text untouched.
                    If Trim(EditCtrl.Text) <> "" Then
                        If MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@SQL_CLEAR_CONT"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Datalink SQL") = MsgBoxResult.No Then
                            e.Effect = DragDropEffects.None
                            Exit Sub
                        Else
                            EditCtrl.Clear()
                        End If
                    End If
                    ' The SET QUERYMODE line for the current mode comes first; a mode not listed
                    ' here adds no directive.
                    Select Case Me.clsCommon.pQueryMode
                        Case csDtoQuery.LS_QUERY_MODE.DATA_LINK
                            xclip = "SET QUERYMODE DATA_LINK" & vbCrLf
                        Case csDtoQuery.LS_QUERY_MODE.DETAIL_REPORT
                            xclip = "SET QUERYMODE DETAIL_REPORT" & vbCrLf
                        Case csDtoQuery.LS_QUERY_MODE.SUMMARY_LINK
                            xclip = "SET QUERYMODE SUMMARY_LINK" & vbCrLf
                        Case csDtoQuery.LS_QUERY_MODE.SUMMARY_REPORT
                            xclip = "SET QUERYMODE SUMMARY_REPORT" & vbCrLf
                        Case csDtoQuery.LS_QUERY_MODE.TASK
                            xclip = "SET QUERYMODE TASK" & vbCrLf
                    End Select
                    Dim left As String = "" : Dim right As String = ""
                    xclip = xclip & "SELECT TOP 100 * " & vbCrLf
                    ' The FROM target is the product code joined with the node's CodePath, or with
                    ' TableInternalCode when CodePath is empty. For example, ProductCode "P", an
                    ' empty CodePath and TableInternalCode "T" give "[P.T]".
                    xclip = xclip & "FROM " & "[" & Me.clsCommon.pQuery.ProductCode & "." & IIf(trvnode.CodePath = "", trvnode.TableInternalCode, trvnode.CodePath) & "]" & vbCrLf
                    ' Each non-null query filter becomes a "[CodePath] = 'first value'" line.
                    ' defaultfiltervalue ends up holding the first value of the last non-null
                    ' filter, and that value is the one used to look up default rows.
                    If Me.clsCommon.pQuery.FilterList.Item Is Nothing = False Then
                        xclip = xclip & "WHERE" & vbCrLf
                        For i = 0 To UBound(Me.clsCommon.pQuery.FilterList.Item) Step 1
                            If Not Me.clsCommon.pQuery.FilterList.Item(i) Is Nothing Then
                                filterstr = filterstr & "[" & Me.clsCommon.pQuery.FilterList.Item(i).CodePath & "] = '" & Me.clsCommon.pQuery.FilterList.Item(i).Value(0) & "'" & vbCrLf
                                defaultfiltervalue = Me.clsCommon.pQuery.FilterList.Item(i).Value(0)
                            End If
                        Next
                        xclip = xclip & filterstr
                        ' defaultfiltervalues stays Nothing whenever the query has no filters, so
                        ' the mandatory-field logic below then falls back to '<ALL>' or the node's
                        ' TableMod value.
                        defaultfiltervalues = GetDefaultFilterValues(defaultfiltervalue)
                    End If
                    ' Builds one clause per mandatory field in tableStr. The first clause starts
                    ' with WHERE when none exists yet; later ones start with AND. For example,
                    ' with no query filters and mandatory fields A and B that do not match
                    ' TableModCodePath, this gives "WHERE [A] = '<ALL>'" and then "AND [B] =
                    ' '<ALL>'".
                    If trvnode.MandatoryFields IsNot Nothing AndAlso trvnode.MandatoryFields.Item Is Nothing = False Then
                        fields = CType(trvnode.MandatoryFields, csDtoFieldList)
                        For i = 0 To UBound(fields.Item, 1) Step 1
                            ' The check also looks at tableStr, because the WHERE added for the
                            ' first mandatory field exists only there until it is appended to
                            ' xclip.
                            If InStr(xclip, "WHERE") <> 0 Or InStr(tableStr, "WHERE") <> 0 Then
                                If defaultfiltervalues Is Nothing = False Then
                                    For y As Integer = 0 To UBound(defaultfiltervalues.Item)
                                        ' A default row applies when its column 0 equals the
                                        ' field's code path, and its column 2 holds the default
                                        ' value. When default rows exist, a field with no matching
                                        ' row gets no clause.
                                        If defaultfiltervalues.Item(y).Value(0) = fields.Item(i).CodePath Then
                                            If defaultfiltervalues.Item(y).Value(2) <> "" Then
                                                ' A category 40 or 30 field whose code path is the
                                                ' node's TableModCodePath always takes the node's
                                                ' TableModValue, even if a default value exists.
                                                If (fields.Item(i).Category = 40 Or fields.Item(i).Category = 30) _
                                                    And fields.Item(i).CodePath = trvnode.TableModCodePath Then
                                                    tableStr &= "AND " & "[" & fields.Item(i).CodePath & "] = '" & trvnode.TableModValue & "'" & vbCrLf
                                                    Exit For
                                                Else
                                                    tableStr &= "AND [" & fields.Item(i).CodePath & "] = '" & defaultfiltervalues.Item(y).Value(2) & "'" & vbCrLf
                                                    Exit For
                                                End If
                                            Else
                                                If (fields.Item(i).Category = 40 Or fields.Item(i).Category = 30) _
                                                    And fields.Item(i).CodePath = trvnode.TableModCodePath Then
                                                    tableStr &= "AND " & "[" & fields.Item(i).CodePath & "] = '" & trvnode.TableModValue & "'" & vbCrLf
                                                Else
                                                    tableStr &= "AND [" & fields.Item(i).CodePath & "] = '<ALL>'" & vbCrLf
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next
                                Else
                                    If (fields.Item(i).Category = 40 Or fields.Item(i).Category = 30) _
                                        And fields.Item(i).CodePath = trvnode.TableModCodePath Then
                                        tableStr &= "AND " & "[" & fields.Item(i).CodePath & "] = '" & trvnode.TableModValue & "'" & vbCrLf
                                    Else
                                        tableStr &= "AND [" & fields.Item(i).CodePath & "] = '<ALL>'" & vbCrLf
                                    End If
                                End If
                            Else
                                ' First mandatory clause: tableStr is assigned here, not appended,
                                ' and the clause opens the WHERE.
                                If (fields.Item(i).Category = 40 Or fields.Item(i).Category = 30) _
                                And fields.Item(i).CodePath = trvnode.TableModCodePath Then
                                    tableStr = "WHERE " & "[" & fields.Item(i).CodePath & "] = '" & trvnode.TableModValue & "'" & vbCrLf
                                Else
                                    tableStr = "WHERE [" & fields.Item(i).CodePath & "] = '<ALL>'" & vbCrLf
                                End If
                            End If
                        Next
                        xclip = xclip & tableStr
                    End If
                    ' The generated query goes in through the clipboard, replacing its contents.
                    ' Afterwards this editor re-registers itself with clsCommon so that results
                    ' are shown in its own grid.
                    Clipboard.Clear()
                    Clipboard.SetText(xclip, TextDataFormat.UnicodeText)
                    EditCtrl.Paste()
                    Me.clsCommon.pSQLEditorFormControls = Me.Controls
                    Me.clsCommon.pUserCtrlSQLEditor = Me
                Case 20, 35, 50
                    Dim xclipName As String = "" : Dim clipstr As String = ""
                    Try
                        If InStr(EditCtrl.SelectionStart, EditCtrl.Text, "</UDO>") <> 0 Then
                            xclipName = "{" & trvnode.CodePath & "}"
                        Else
                            xclipName = "[" & trvnode.CodePath & "] /*" & trvnode.Description & "*/"
                        End If
                    Catch
                        xclipName = "[" & trvnode.CodePath & "] /*" & trvnode.Description & "*/"
                    End Try

                    ' Same select-list comma rule as in EditCtrlSetText; the caret-0 guard keeps
                    ' InStr from throwing here.
                    If EditCtrl.SelectionStart <> 0 Then
                        If InStr(EditCtrl.SelectionStart, UCase(EditCtrl.Text), "FROM") <> 0 And InStrRev(UCase(EditCtrl.Text), "SELECT", EditCtrl.SelectionStart) <> 0 Then
                            xclipName = xclipName & ","
                        End If
                    End If
                    Clipboard.Clear()
                    Clipboard.SetText(xclipName, TextDataFormat.UnicodeText)
                    EditCtrl.Paste()
            End Select
            e.Effect = DragDropEffects.None
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try
    End Sub

    ''' <summary>
    ''' Only tree-node data gets the Copy effect; any other data leaves the effect at None, and
    ''' DragDrop then returns at once.
    ''' </summary>
    Private Sub EditCtrl_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles EditCtrl.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub EditCtrl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EditCtrl.KeyUp
        ' SelectionStart is 0-based, so a caret before the first character shows "Char Pos 0".
        ToolStripStatusCharPos.Text = "Char Pos " & EditCtrl.SelectionStart
    End Sub

    Private Sub EditCtrl_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles EditCtrl.MouseClick
        ToolStripStatusCharPos.Text = "Char Pos " & EditCtrl.SelectionStart
    End Sub

    Private Sub EditCtrl_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditCtrl.SelectionChanged
        If EditCtrl.SelectionStart <> 0 Then OriginalSelStart = EditCtrl.SelectionStart
    End Sub

    ''' <summary>
    ''' Runs on every edit. It re-registers this editor with clsCommon before raising the change
    ''' event, so handlers find the editor whose text just changed.
    ''' </summary>
    Private Sub EditCtrl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditCtrl.TextChanged
        Try
            Me.clsCommon.pSQLEditorFormControls = Me.Controls
            Me.clsCommon.pUserCtrlSQLEditor = Me
            Me.clsCommon.FireEditCtrlTextChangeEvent(True)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try

    End Sub

    Private Sub mnuSpCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpCopy.Click
        Try
            FpSpreadOutput.ActiveSheet.ClipboardCopy()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub mnuSpDeselAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpDeselAll.Click
        FpSpreadOutput.ActiveSheet.ClearSelection()
    End Sub

    Private Sub mnuSpSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpSelAll.Click
        ' The range starts at row 0, column 0 and spans the sheet's full row and column counts, so
        ' every cell is selected.
        FpSpreadOutput.ActiveSheet.AddSelection(0, 0, FpSpreadOutput.ActiveSheet.RowCount, FpSpreadOutput.ActiveSheet.ColumnCount)
    End Sub

    Private Sub FpSpreadOutput_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SpreadCntxtMenu.Show()
        End If
    End Sub

    ''' <summary>
    ''' Stops handling clsCommon's events and clears the references clsCommon holds to this
    ''' editor's controls and form; clsCommon keeps the editor, whose text it still reads.
    ''' </summary>
    Private Sub UCSQLEditor_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            clsCommonEvents = Nothing
            Me.clsCommon.pSQLEditorFormControls = Nothing
            Me.clsCommon.pSQLEditorForm = Nothing

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Entering the control makes it the editor clsCommon works with. Paging and result display
    ''' then target the editor entered most recently.
    ''' </summary>
    Private Sub UCSQLEditor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        Try
            Me.clsCommon.pSQLEditorFormControls = Me.Controls
            Me.clsCommon.pUserCtrlSQLEditor = Me
        Catch

        End Try

    End Sub

    Private Sub UCSQLEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer
        Dim langlist As New csDtoLanguageList
        Dim tagstr As Object = Nothing
        Dim tsmi As ToolStripMenuItem
        Try
            cmPageLbl.Text = ""
            cmPageNext.Enabled = False
            cmPagePrevious.Enabled = False
            navigateToolbar.Visible = False
            Me.clsCommon.pSQLEditorFormControls = Me.Controls
            Me.clsCommon.pUserCtrlSQLEditor = Me
            ProcessInfo.Text = Me.clsCommon.poAgora.Culture.TransMes("@READY")
            langlist = Me.clsCommon.poAgora.Culture.ListGet
            LanguageToolStripMenuItem.DropDownItems.Clear()
            If langlist.Item Is Nothing = False Then
                For i = 0 To UBound(langlist.Item, 1)
                    tsmi = New ToolStripMenuItem()
                    tsmi.Name = CInt(langlist.Item(i).Id)
                    tsmi.Size = New System.Drawing.Size(122, 22)
                    tsmi.Text = langlist.Item(i).Description
                    tagstr = "SET LANGUAGE " & Format(CInt(langlist.Item(i).Id), "00") & "    /*" & tsmi.Text & "*/"
                    tsmi.Tag = tagstr
                    LanguageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {tsmi})
                Next
            End If
            LoadFontSettings()
            UpdateShowParams()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
        End Try
    End Sub

    ''' <summary>
    ''' Queries the system filters table for the current product code, table code and the given
    ''' super code, with each value quoted inline. It returns Nothing when the engine sends feedback
    ''' items or anything throws, and DragDrop then treats the field as having no defaults.
    ''' </summary>
    Private Function GetDefaultFilterValues(ByVal SuperCode As String) As csDtoRecordSet
        Try
            Dim strSQL As String
            Dim rs As csDtoRecordSet
            Dim fb As csDtoQueryFeedBackList
            strSQL = "SET QUERYMODE DETAIL_REPORT "
            strSQL = strSQL & " SELECT * FROM [VISION.SYSFILTERS] "
            strSQL = strSQL & " WHERE [/SYSFILTERS/Product]='" & Me.clsCommon.pQuery.ProductCode & "'"
            strSQL = strSQL & " AND [/SYSFILTERS/Super]='" & SuperCode & "'"
            strSQL = strSQL & " AND [/SYSFILTERS/TableCode]='" & Me.clsCommon.pQuery.TableCode & "'"
            fb = Me.clsCommon.poAgora.Fenteno.Query.ExecuteSQL(strSQL, rs)
            If Not fb.Item Is Nothing Then
                For i As Int16 = 0 To UBound(fb.Item, 1) Step 1
                    MsgBox(fb.Item(i).UserMessage & vbLf & fb.Item(i).DeveloperMessage)
                Next
                Return Nothing
            Else
                Return rs
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Exposes the Run SQL item so the hosting form can use it directly.
    ''' </summary>
    Public ReadOnly Property RunSQLMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Get
            Return RunSQLToolStripMenuItem
        End Get
    End Property

    Private Sub RunSQLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunSQLToolStripMenuItem.Click
        Me.clsCommon.ExecuteSQL()
    End Sub

    Private Sub ClearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearToolStripMenuItem.Click
        EditCtrl.Clear()
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count <> 0 Then
            FpSpreadOutput.PrintSheet(-1)
        Else
            MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@NO_PRINTER_IN"), MsgBoxStyle.Exclamation, "Datalink SQL")
            Exit Sub
        End If
    End Sub

    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
        With SaveOutputFileDialog
            ' The suggested file name comes from clsCommon.pSQLEditorForm, which the Disposed
            ' handler sets to Nothing.
            .FileName = Me.clsCommon.pSQLEditorForm.Text & ".xls"
            .Filter = "Excel (*.xls)|*.xls"
            If SaveOutputFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If .CheckPathExists = False Then
                    MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@BGT_ERR6", .FileName), MsgBoxStyle.Exclamation, "Datalink SQL")
                    Exit Sub
                End If
                ' The overwrite prompt is shown only when the dialog's CheckFileExists is set.
                ' Otherwise the save goes ahead, and a failure is reported with the already-open
                ' message.
                If .CheckFileExists Then
                    If MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@FILE_EXISTS_OW", .FileName), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Datalink SQL") = MsgBoxResult.Yes Then
                        ' SaveAsFiltered is passed to SaveExcel so the spreadsheet is saved with
                        ' its filter settings.
                        FpSpreadOutput.SaveExcel(.FileName, FarPoint.Excel.ExcelSaveFlags.SaveAsFiltered)
                    End If
                Else
                    Try
                        FpSpreadOutput.SaveExcel(.FileName, FarPoint.Excel.ExcelSaveFlags.SaveAsFiltered)
                    Catch ex As Exception
                        MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@ALREADY_OPEN", .FileName), MsgBoxStyle.Exclamation, "Datalink SQL")
                        Err.Clear()
                    End Try
                    If Err.Number = 5 Then
                        MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@ALREADY_OPEN", .FileName), MsgBoxStyle.Exclamation, "Datalink SQL")
                        Err.Clear()
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Same flow as the Excel export, but the grid is saved to XML through Save.
    ''' </summary>
    Private Sub XmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XmlToolStripMenuItem.Click
        With SaveOutputFileDialog
            .FileName = Me.clsCommon.pSQLEditorForm.Text & ".xml"
            .Filter = "Excel (*.xml)|*.xml"
            If SaveOutputFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If .CheckPathExists = False Then
                    MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@BGT_ERR6", .FileName), MsgBoxStyle.Exclamation, "Datalink SQL")
                    Exit Sub
                End If
                If .CheckFileExists Then
                    If MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@FILE_EXISTS_OW", .FileName), MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Datalink SQL") = MsgBoxResult.Yes Then
                        FpSpreadOutput.Save(.FileName, True)
                    End If
                Else
                    Try
                        FpSpreadOutput.Save(.FileName, True)
                    Catch ex As Exception
                        MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@ALREADY_OPEN", .FileName), MsgBoxStyle.Exclamation, "Datalink SQL")
                        Err.Clear()
                    End Try
                    If Err.Number = 5 Then
                        MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@ALREADY_OPEN", .FileName), MsgBoxStyle.Exclamation, "Datalink SQL")
                        Err.Clear()
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Prepends a page-size directive only when no "set pagesize" text exists anywhere in the
    ''' editor, in any case, so repeated clicks add it once.
    ''' </summary>
    Private Sub PagingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PagingToolStripMenuItem.Click
        If InStr(LCase(EditCtrl.Text), "set pagesize") = 0 Then
            EditCtrl.Text = "SET PAGESIZE 10" & vbCrLf & EditCtrl.Text
        End If
    End Sub

    Private Sub LookupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LookupToolStripMenuItem.Click
        If InStr(LCase(EditCtrl.Text), "set lookupcode") = 0 Then
            EditCtrl.Text = "SET LOOKUPCODE [Code Path]" & vbCrLf & EditCtrl.Text
        End If
    End Sub

    ''' <summary>
    ''' The query-mode items all share the same guard: if any SET QUERYMODE line exists, nothing is
    ''' added, so an existing mode is never replaced.
    ''' </summary>
    Private Sub SummaryLinkToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SummaryLinkToolStripMenuItem.Click
        If InStr(LCase(EditCtrl.Text), "set querymode") = 0 Then
            EditCtrl.Text = "SET QUERYMODE SUMMARY_LINK" & vbCrLf & EditCtrl.Text
        End If
    End Sub

    Private Sub SummaryReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SummaryReportToolStripMenuItem.Click
        If InStr(LCase(EditCtrl.Text), "set querymode") = 0 Then
            EditCtrl.Text = "SET QUERYMODE SUMMARY_REPORT" & vbCrLf & EditCtrl.Text
        End If
    End Sub

    Private Sub DataLinkToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataLinkToolStripMenuItem.Click
        If InStr(LCase(EditCtrl.Text), "set querymode") = 0 Then
            EditCtrl.Text = "SET QUERYMODE DATA_LINK" & vbCrLf & EditCtrl.Text
        End If
    End Sub

    Private Sub DetailReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailReportToolStripMenuItem.Click
        If InStr(LCase(EditCtrl.Text), "set querymode") = 0 Then
            EditCtrl.Text = "SET QUERYMODE DETAIL_REPORT" & vbCrLf & EditCtrl.Text
        End If
    End Sub

    Private Sub TaskToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskToolStripMenuItem.Click
        If InStr(LCase(EditCtrl.Text), "set querymode") = 0 Then
            EditCtrl.Text = "SET QUERYMODE TASK" & vbCrLf & EditCtrl.Text
        End If
    End Sub

    ''' <summary>
    ''' The clicked item's Tag is the SET LANGUAGE directive built in Load; it is prepended only if
    ''' no language directive exists yet.
    ''' </summary>
    Private Sub LanguageToolStripMenuItem_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles LanguageToolStripMenuItem.DropDownItemClicked
        If InStr(LCase(EditCtrl.Text), "set language") = 0 Then
            EditCtrl.Text = e.ClickedItem.Tag & vbCrLf & EditCtrl.Text
        End If
    End Sub

    ''' <summary>
    ''' Always prepends a UDO template followed by a blank line, with no check for an existing
    ''' block.
    ''' </summary>
    Private Sub UDOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UDOToolStripMenuItem.Click
        Dim xstr As String = ""
        xstr = "<UDO>" & vbCrLf & "<Code>EnterCode</Code>" & vbCrLf & "<Description>Enter Description</Description>" & vbCrLf & "<ScriptBuffer> 10 * 2</ScriptBuffer>" & vbCrLf & "<DataType>Currency</DataType>" & vbCrLf & "</UDO>" & vbCrLf
        EditCtrl.Text = xstr & vbCrLf & EditCtrl.Text
    End Sub
    ''' <summary>
    ''' Each keyword is colored in turn, and the caret is put back where it was before.
    ''' </summary>
    Private Sub SetKeywordColors()
        Dim lngStart As Integer = 0
        lngStart = EditCtrl.SelectionStart

        HighlightKeyWord("SELECT", Color.Blue)
        HighlightKeyWord("AND", Color.Blue)
        HighlightKeyWord("WHERE", Color.Blue)
        HighlightKeyWord("FROM", Color.Blue)
        HighlightKeyWord("GROUP BY", Color.Blue)
        HighlightKeyWord("OR", Color.Blue)
        HighlightKeyWord("BETWEEN", Color.Blue)
        HighlightKeyWord("IN", Color.Blue)

        EditCtrl.SelectionStart = lngStart
    End Sub
    ''' <summary>
    ''' RichTextBox.Find selects each match, so SelectionColor colors exactly that word. The first
    ''' search is whole-word and case-insensitive; later searches also match case and start one
    ''' character past the previous match.
    ''' </summary>
    Private Sub HighlightKeyWord(ByVal Word As String, ByVal Color As System.Drawing.Color)
        Dim lngSelMarker As Long, index As Long
        With EditCtrl
            lngSelMarker = .SelectionStart
            index = .Find(Word, 0, .TextLength, RichTextBoxFinds.WholeWord)
            Do While index <> -1
                .SelectionColor = Color
                index = .Find(Word, .SelectionStart + 1, .TextLength, RichTextBoxFinds.WholeWord Or RichTextBoxFinds.MatchCase)
            Loop
            .SelectionStart = lngSelMarker
        End With
    End Sub

    ''' <summary>
    ''' The font in the dialog is applied to the grid and stored whichever button closes it. Size,
    ''' family name and style (as an integer) are written to the current user's registry, where
    ''' LoadFontSettings reads them back.
    ''' </summary>
    Private Sub SetFontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetFontToolStripMenuItem.Click
        OutputFontDialog.ShowEffects = False
        OutputFontDialog.ShowDialog()
        Dim rkey As Microsoft.Win32.RegistryKey
        Dim fnt As System.Drawing.Font
        fnt = OutputFontDialog.Font
        FpSpreadOutput.Font = fnt
        ' Opened writable, because the three values are set on this key.
        rkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\Font", True)
        ' The Font subkey is created under its parent, which is itself created when absent.
        If rkey Is Nothing Then
            rkey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\Vision\FentenoSQL")
            rkey.CreateSubKey("Font").Close()
            rkey.Close()
            rkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\Font", True)
            rkey.SetValue("size", fnt.Size)
            rkey.SetValue("family", fnt.FontFamily.Name)
            rkey.SetValue("style", CInt(fnt.Style))
        Else
            rkey.SetValue("size", fnt.Size)
            rkey.SetValue("family", fnt.FontFamily.Name)
            rkey.SetValue("style", CInt(fnt.Style))
        End If
        rkey.Close()
    End Sub
    ''' <summary>
    ''' Restores the grid font from the registry at load time. When the key does not exist, the
    ''' designer font is kept.
    ''' </summary>
    Private Sub LoadFontSettings()
        Dim rkey As Microsoft.Win32.RegistryKey
        rkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\Font", False)
        If rkey Is Nothing = False Then
            Dim fsize As Single
            Dim ffamily As String
            Dim fstyle As FontStyle
            Dim fnt As Font
            fsize = rkey.GetValue("size")
            ffamily = rkey.GetValue("family")
            fstyle = rkey.GetValue("style")
            rkey.Close()
            fnt = New Font(ffamily, fsize, fstyle)
            OutputFontDialog.Font = fnt
            FpSpreadOutput.Font = fnt
        End If
    End Sub

    ''' <summary>
    ''' Flips the check, stores the new state in clsCommon and raises ShowParamsChange, which
    ''' reaches UpdateShowParams in every editor sharing that clsCommon.
    ''' </summary>
    Private Sub ShowParamsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowParamsToolStripMenuItem.Click
        If Not Me.ShowParamsToolStripMenuItem.Checked Then
            Me.ShowParamsToolStripMenuItem.Checked = True
        Else
            Me.ShowParamsToolStripMenuItem.Checked = False
        End If
        Me.clsCommon.pShowParameters = Me.ShowParamsToolStripMenuItem.Checked
        Me.clsCommon.ShowParamsEventChange()
    End Sub

    ''' <summary>
    ''' Copies clsCommon.pShowParameters onto the menu check. Load calls it directly, and the
    ''' ShowParamsChange event triggers it afterwards.
    ''' </summary>
    Public Sub UpdateShowParams() Handles clsCommonEvents.ShowParamsChange
        If Not Me.clsCommon.pShowParameters Then
            Me.ShowParamsToolStripMenuItem.Checked = False
        Else
            Me.ShowParamsToolStripMenuItem.Checked = True
        End If
    End Sub
End Class

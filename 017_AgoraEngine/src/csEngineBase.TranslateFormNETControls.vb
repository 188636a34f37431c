' Translates the visible text of a Windows Forms control tree in place, replacing labels whose Tag
' or Text begins with "@" by the result of TranslateGetText. TranslateFormNETNest is the entry
' point. It walks every child control recursively and applies the generic text and font handlers.
' It then dispatches by exact runtime type name to the ListView, ComboBox, MenuStrip and ToolStrip
' handlers, and finally to any attached context menu strip. The strip handlers use late-bound
' Object items and recurse through TranslateFormNETSubMenuStripSet, so drop-downs at any depth are
' reached. An empty translation always leaves the existing text unchanged, and most errors are
' swallowed without a report.
Partial Class csEngineBase
    Inherits csEngineBaseGlobals

#Region "Form Translate"

    Public Sub TranslateFormNETListView(ByRef lv As ListView)
        Try
            'column headers
            If Not (lv.Columns Is Nothing) Then
                Dim ii As Integer
                For ii = 0 To lv.Columns.Count - 1
                    If Not (lv.Columns(ii).Tag Is Nothing) Then
                        If lv.Columns(ii).Tag.ToString Like "@*" Then
                            Dim sTranslate As String = TranslateGetText(lv.Columns(ii).Tag.ToString)
                            If sTranslate <> "" Then
                                lv.Columns(ii).Text = sTranslate
                            End If
                        End If
                    End If
                Next
            End If

            'items
            If Not (lv.Items Is Nothing) Then
                ' Items are translated only when the list holds fewer than 500. A list of exactly
                ' 500 keeps its item text here, although the ListView branch of
                ' TranslateFormNETTextSet still handles it.
                If lv.Items.Count < 500 Then
                    Dim iii As Integer
                    For iii = 0 To lv.Items.Count - 1
                        If Not (lv.Items(iii).Tag Is Nothing) Then
                            If lv.Items(iii).Tag.ToString Like "@*" Then
                                Dim sTranslate As String = TranslateGetText(lv.Items(iii).Tag.ToString)
                                If sTranslate <> "" Then
                                    lv.Items(iii).Text = sTranslate
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch
        End Try
    End Sub

    Public Sub TranslateFormNETToolStripSet(ByRef mn As ToolStrip)
        Dim sTranslate As String
        Dim itmx As Object
        Try
            For Each itmx In mn.Items
                Try
                    If Not (itmx.Tag Is Nothing) Then
                        If itmx.Tag.ToString Like "@*" Then
                            sTranslate = TranslateGetText(itmx.Tag.ToString)
                            If sTranslate <> "" Then
                                itmx.Text = sTranslate
                            End If

                        ElseIf (itmx.Text Like "@*") Then
                            sTranslate = TranslateGetText(itmx.Text)
                            If sTranslate <> "" Then
                                itmx.Text = sTranslate
                            End If
                        End If
                    End If
                Catch
                End Try
                ' This step has its own Try, so a failed text lookup does not skip the drop-down.
                ' An item type without a DropDownItems member raises a late-binding error that is
                ' swallowed here.
                Try
                    If Not (itmx.DropDownItems Is Nothing) Then
                        If itmx.DropDownItems.Count > 0 Then
                            TranslateFormNETSubMenuStripSet(itmx.DropDownItems)
                        End If
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Applies the same Tag-then-Text rule per item as TranslateFormNETToolStripSet, to a context
    ''' menu strip's items, and hands each non-empty drop-down to the recursive sub-menu walker.
    ''' </summary>
    Public Sub TranslateFormNETContextMenuStripSet(ByRef mn As ContextMenuStrip)
        Dim sTranslate As String
        Dim itmx As Object
        Try
            For Each itmx In mn.Items
                Try
                    If Not (itmx.Tag Is Nothing) Then
                        If itmx.Tag.ToString Like "@*" Then
                            sTranslate = TranslateGetText(itmx.Tag.ToString)
                            If sTranslate <> "" Then
                                itmx.Text = sTranslate
                            End If

                        ElseIf (itmx.Text Like "@*") Then
                            sTranslate = TranslateGetText(itmx.Text)
                            If sTranslate <> "" Then
                                itmx.Text = sTranslate
                            End If
                        End If
                    End If
                Catch
                End Try
                Try
                    If Not (itmx.DropDownItems Is Nothing) Then
                        If itmx.DropDownItems.Count > 0 Then
                            TranslateFormNETSubMenuStripSet(itmx.DropDownItems)
                        End If
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub

    Public Sub TranslateFormNETMenuStripSet(ByRef mn As MenuStrip)

        Dim sTranslate As String

        ' itmx is Object, so any top-level item type is walked; DropDownItems is late-bound and
        ' an item without it is skipped by the inner Try.
        Dim itmx As Object
        Try
            For Each itmx In mn.Items
                ' Unlike the other strip handlers, this text lookup has no inner Try. An error on
                ' one top-level item reaches the outer Catch, and the remaining items are not
                ' visited.
                If Not (itmx.Tag Is Nothing) Then
                    If itmx.Tag.ToString Like "@*" Then
                        sTranslate = TranslateGetText(itmx.Tag.ToString)
                        If sTranslate <> "" Then
                            itmx.Text = sTranslate
                        End If
                    ElseIf itmx.Text Like "@*" Then
                        sTranslate = TranslateGetText(itmx.Text)
                        If sTranslate <> "" Then
                            itmx.Text = sTranslate
                        End If
                    End If
                End If

                Try
                    If Not (itmx.DropDownItems Is Nothing) Then
                        If itmx.DropDownItems.Count > 0 Then
                            TranslateFormNETSubMenuStripSet(itmx.DropDownItems)
                        End If
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Recursion stops at items with no DropDownItems or an empty collection. For a File &gt;
    ''' Export &gt; PDF menu, TranslateFormNETMenuStripSet handles File, then this method runs once
    ''' for the Export level and once more for the PDF level.
    ''' </summary>
    Public Sub TranslateFormNETSubMenuStripSet(ByRef MenuItems As ToolStripItemCollection)
        Dim sTranslate As String
        Dim itmx As Object
        Try
            For Each itmx In MenuItems
                Try
                    If Not (itmx.Tag Is Nothing) Then
                        If itmx.Tag.ToString Like "@*" Then
                            sTranslate = TranslateGetText(itmx.Tag.ToString)
                            If sTranslate <> "" Then
                                itmx.Text = sTranslate
                            End If

                        ElseIf (itmx.Text Like "@*") Then
                            sTranslate = TranslateGetText(itmx.Text)
                            If sTranslate <> "" Then
                                itmx.Text = sTranslate
                            End If
                        End If
                    End If
                Catch
                End Try
                Try
                    If Not (itmx.DropDownItems Is Nothing) Then
                        If itmx.DropDownItems.Count > 0 Then
                            TranslateFormNETSubMenuStripSet(itmx.DropDownItems)
                        End If
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Translates any legacy ContextMenu first. A ListView is then handled by its own branch and
    ''' returns early; every other control has its String Tag looked up.
    ''' </summary>
    Public Sub TranslateFormNETTextSet(ByRef oc As Control)

        Dim sTranslate As String
        Dim sItemText As String
        Dim sToolTip As String

        If Not (oc.ContextMenu Is Nothing) Then
            TranslateFormNETContextMenuSet(oc.ContextMenu)
        End If

        ' TypeName gives the exact runtime class name, so a class derived from ListView falls
        ' through to the generic Tag branch.
        Select Case TypeName(oc)
            Case "ListView"
                Dim ii As Integer
                Dim i2 As Integer

                '// column header
                Dim olv As ListView = oc
                ' Headers are matched here by their Text, the opposite of
                ' TranslateFormNETListView. Items still need a String Tag starting with "@", and
                ' lists of up to 500 items are processed.
                For ii = 0 To olv.Columns.Count - 1
                    If olv.Columns(ii).Text Like "@*" Then
                        sTranslate = TranslateGetText(olv.Columns(ii).Text)
                        If sTranslate <> "" Then olv.Columns(ii).Text = sTranslate
                    End If
                Next


                If olv.Items.Count <= 500 Then
                    For i2 = 0 To olv.Items.Count - 1
                        If TypeName(olv.Items(i2).Tag) = "String" Then
                            If olv.Items(i2).Tag Like "@*" Then
                                sTranslate = TranslateGetText(olv.Items(i2).Tag)
                                If sTranslate <> "" Then olv.Items(i2).Text = sTranslate
                            End If
                        End If
                    Next

                End If

                Exit Sub
            Case Else

        End Select
        sItemText = ""
        ' On Error Resume Next stays in force for the rest of the method. Err.Clear plus the
        ' Err.Number check keep a failed TranslateGetText from writing its result into Text.
        On Error Resume Next


        Err.Clear()
        ' Here any non-empty String Tag is looked up, whether or not it starts with "@". A Tag of
        ' another type, or an empty one, ends the method.
        If TypeName(oc.Tag) = "String" Then sItemText = CStr(oc.Tag)
        If sItemText = "" Then Exit Sub
        sTranslate = TranslateGetText(sItemText)
        If Err.Number = 0 Then
            If sTranslate <> "" Then
                oc.Text = sTranslate
            End If
        End If
        ' Single ampersands are stripped unless a spaced "& " is present. For example, "Save &As"
        ' becomes "Save As", while "Tom & Jerry" is kept.
        sToolTip = TranslateGetToolTip(sItemText)
        If sToolTip <> "" Then
            If InStr(sToolTip, "&") <> 0 Then
                If InStr(sToolTip, "& ") = 0 Then
                    sToolTip = Replace(sToolTip, "&", "")
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Only the children of oc are visited, never oc itself, so the caller passes the form or
    ''' container whose contents should be translated.
    ''' </summary>
    Public Sub TranslateFormNETNest(ByRef oc As Control)
        Try
            Dim oChild As Control
            For Each oChild In oc.Controls()

                ' Each child is processed in this order: generic Tag text and font, then the
                ' type-specific handler, then its context menu strip, then its own children. A
                ' ListView therefore passes through both the TextSet branch and
                ' TranslateFormNETListView.
                TranslateFormNETTextSet(oChild)
                TranslateFormNETFontSet(oChild.Font)
                Select Case TypeName(oChild)
                    Case "MenuStrip"
                        ' The Select has already matched the exact type name, so the implicit
                        ' narrowing of the Control to the parameter type succeeds.
                        TranslateFormNETMenuStripSet(oChild)
                    Case "ToolStrip"
                        TranslateFormNETToolStripSet(oChild)
                    Case "ComboBox"
                        TranslateFormNETComboBox(oChild)
                    Case "ListView"
                        TranslateFormNETListView(oChild)
                End Select
                Try
                    ' A context menu strip is translated only when its Name is not Nothing. Errors
                    ' are swallowed here so they do not end the walk.
                    If Not (oChild.ContextMenuStrip Is Nothing) Then
                        If Not (oChild.ContextMenuStrip.Name Is Nothing) Then
                            TranslateFormNETContextMenuStripSet(oChild.ContextMenuStrip)
                        End If
                    End If
                Catch
                End Try
                If oChild.Controls.Count > 0 Then

                    TranslateFormNETNest(oChild)

                End If
            Next
        Catch ex As Exception
            ' Any other exception ends the walk of the remaining siblings at this level. It is
            ' reported through WindowDebug, tagged with the class and method name.
            WindowDebug(Me.GetType.FullName + "." + Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

#End Region


End Class

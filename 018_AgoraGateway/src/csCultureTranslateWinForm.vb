' Localizes a Windows Forms interface by replacing texts marked with keys that start with "@", and
' gathers those keys from a form so a translation table can be built. The public Set functions
' store parallel key and description arrays in the class fields. They then walk classic menus, the
' nested control tree and the items of strips, list views and combo boxes, resolving each key with
' FindKeyDescr. The Get functions walk the same structures without changing any text, join the
' keys they find with tabs through AddToList and split the result into an array. Most steps sit in
' empty Catch blocks, so a failure usually skips one control or the rest of one collection.
Imports System.Windows.Forms
Public Class csCultureTranslateWinForm
#Region "Translate Form"
    ''' <summary>
    ''' Key array searched by FindKeyDescr; the description for _LangKeyList(I) is _LangDescList(I).
    ''' Only the two public Set functions assign these fields, and the fields keep their values
    ''' between calls. The public TranslateFormNETContextMenuStripSet therefore translates only
    ''' after one of those functions has run; before that, FindKeyDescr throws inside that method's
    ''' Try and the strip is left unchanged.
    ''' </summary>
    Dim _LangKeyList() As String
    Dim _LangDescList() As String
    ''' <summary>
    ''' The main menu and the form context menu are visited to any depth here. The form Tag lookup is outside
    ''' any Try, so an exception from FindKeyDescr reaches the caller.
    ''' </summary>
    Public Function WinFormSetDescriptions(ByRef pForm As Form, ByRef LangKeyList() As String, ByRef LangDescList() As String) As Boolean
        Dim mn As MenuItem
        Dim strTag As String
        _LangKeyList = LangKeyList
        _LangDescList = LangDescList
        ' TypeName must report exactly "String", so a Tag of another type is ignored for the
        ' caption even if its ToString starts with "@". The pattern "@*" matches any text whose
        ' first character is "@", including "@" alone.
        If TypeName(pForm.Tag) = "String" Then
            If pForm.Tag.ToString Like "@*" Then
                ' An unknown key does not raise an error: FindKeyDescr returns it prefixed with
                ' "!!", so a form tagged "@Main" with no such entry gets the caption "!!@Main".
                pForm.Text = FindKeyDescr(pForm.Tag)
            End If
        End If

        If pForm.Menu IsNot Nothing Then
            ' Only the top level of the main menu is handled here; submenus go through
            ' TranslateFormNETMenuItemsSet. Unlike the form Tag above, a Tag of any type counts
            ' once its ToString starts with "@", and a Tag key takes precedence over an "@" key
            ' held in the item's own Text. This loop has no Try, so a lookup exception ends the
            ' whole call here.
            For Each mn In pForm.Menu.MenuItems
                strTag = ""
                If mn.Tag IsNot Nothing Then
                    strTag = mn.Tag.ToString
                End If
                If strTag Like "@*" Then
                    mn.Text = FindKeyDescr(mn.Tag)
                ElseIf mn.Text Like "@*" Then
                    mn.Text = FindKeyDescr(mn.Text)
                End If
                If mn.MenuItems.Count > 0 Then
                    TranslateFormNETMenuItemsSet(mn.MenuItems)
                End If
            Next
        End If
        ' The classic context menu follows the same rules; a ContextMenuStrip attached to the form
        ' itself is not visited, only those of child controls.
        If pForm.ContextMenu IsNot Nothing Then
            TranslateFormNETMenuItemsSet(pForm.ContextMenu.MenuItems)
        End If
        ' Controls are processed last with the same arrays, which WinControlsSetDescriptions
        ' stores in the fields again without effect. True is returned whenever the function
        ' completes, so partial failures inside the swallowed Try blocks are not reported.
        WinControlsSetDescriptions(pForm.Controls, LangKeyList, LangDescList)
        Return True
    End Function

    ''' <summary>
    ''' Depth-first recursive walk of a classic menu collection with the same Tag-then-Text
    ''' precedence as the top-level loop. Text is replaced even when the description found is empty,
    ''' unlike the strip walkers, which keep the old Text in that case.
    ''' </summary>
    Private Sub TranslateFormNETMenuItemsSet(ByVal items As Menu.MenuItemCollection)
        Dim strTag As String
        For Each mi As MenuItem In items
            strTag = ""
            If mi.Tag IsNot Nothing Then
                strTag = mi.Tag.ToString
            End If
            If strTag Like "@*" Then
                mi.Text = FindKeyDescr(strTag)
            ElseIf mi.Text Like "@*" Then
                mi.Text = FindKeyDescr(mi.Text)
            End If
            If mi.MenuItems.Count > 0 Then
                TranslateFormNETMenuItemsSet(mi.MenuItems)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Here a Tag of any type is accepted through ToString, while SetSubControls requires a String
    ''' Tag. Context menu strips are translated for these controls and for nested controls.
    ''' </summary>
    Public Function WinControlsSetDescriptions(ByRef pControls As Control.ControlCollection, ByRef LangKeyList() As String, ByRef LangDescList() As String) As Boolean
        Dim ctr As Control
        Dim strTag As String
        _LangKeyList = LangKeyList
        _LangDescList = LangDescList
        ' Each control passes through three independent Try blocks, so a failure while setting its
        ' Text does not stop its items or its context menu strip from being processed.
        For Each ctr In pControls
            Try
                strTag = ""
                If ctr.Tag IsNot Nothing Then
                    strTag = ctr.Tag.ToString
                End If
                ' Any Tag whose string form starts with "@" replaces the control's Text; a control
                ' without such a Tag keeps its Text even when that Text itself starts with "@".
                If strTag Like "@*" Then
                    ctr.Text = FindKeyDescr(strTag)
                End If
            Catch
            End Try
            Try
                ' TypeName yields the exact runtime class name, so a class derived from ListView
                ' or ComboBox, for instance, is not matched and its items stay untranslated.
                Select Case TypeName(ctr)
                    Case "ListView"
                        TranslateFormNETListView(ctr)
                    Case "ComboBox"
                        TranslateFormNETComboBox(ctr)
                    Case "MenuStrip"
                        TranslateFormNETMenuStripSet(ctr)
                    Case "ToolStrip"
                        TranslateFormNETToolStripSet(ctr)
                End Select
            Catch
            End Try
            Try
                ' When the control has no ContextMenuStrip, reading Name throws a
                ' NullReferenceException that the empty Catch swallows, so controls without a
                ' strip are skipped this way.
                If ctr.ContextMenuStrip.Name IsNot Nothing Then
                    TranslateFormNETContextMenuStripSet(ctr.ContextMenuStrip)
                End If
            Catch
            End Try
            ' Children go to SetSubControls, which recurses to any depth; this call is outside any
            ' Try.
            If ctr.Controls.Count > 0 Then
                SetSubControls(ctr)
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Translates a tool strip's top-level items and recurses into drop-downs. An item's Text is
    ''' checked for a key only when its Tag is set but is not an "@" key, so an item whose Tag is
    ''' Nothing is never translated from its Text. When the description found is empty, the old Text
    ''' is kept.
    ''' </summary>
    Private Sub TranslateFormNETToolStripSet(ByRef mn As ToolStrip)
        Dim strDescr As String
        Dim ddm As Object
        Try
            ' The Tag and Text handling has no Try of its own, so an exception there abandons the
            ' remaining items of this strip through the outer Catch.
            For Each ddm In mn.Items
                If ddm.Tag IsNot Nothing Then
                    If ddm.Tag.ToString Like "@*" Then
                        strDescr = FindKeyDescr(ddm.Tag.ToString)
                        If strDescr <> "" Then
                            ddm.Text = strDescr
                        End If
                    ElseIf ddm.Text Like "@*" Then
                        strDescr = FindKeyDescr(ddm.Text)
                        If strDescr <> "" Then
                            ddm.Text = strDescr
                        End If
                    End If
                End If
                ' Items without a DropDownItems member, such as a separator or a plain button,
                ' raise a late-binding error here; the inner Catch absorbs it and the loop moves
                ' on to the next item.
                Try
                    If ddm.DropDownItems IsNot Nothing AndAlso ddm.DropDownItems.Count > 0 Then
                        TranslateFormNETSubMenuStripSet(ddm.DropDownItems)
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Counterpart of TranslateFormNETToolStripSet that appends each key to the tab-separated
    ''' LangKeyList through AddToList instead of changing any Text. The same Tag-before-Text rule
    ''' applies, so untagged items contribute no key.
    ''' </summary>
    Private Sub TranslateFormNETToolStripGet(ByRef mn As ToolStrip, ByRef LangKeyList As String)
        Dim ddm As Object
        Try
            For Each ddm In mn.Items
                If ddm.Tag IsNot Nothing Then
                    If ddm.Tag.ToString Like "@*" Then
                        AddToList(LangKeyList, ddm.Tag.ToString)
                    ElseIf ddm.Text Like "@*" Then
                        AddToList(LangKeyList, ddm.text)
                    End If
                End If
                Try
                    If ddm.DropDownItems IsNot Nothing AndAlso ddm.DropDownItems.Count > 0 Then
                        TranslateFormNETSubMenuStripGet(ddm.DropDownItems, LangKeyList)
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Replaces, in place, each combo box item whose string form starts with "@" with its
    ''' description string, keeping the item count and order. If the comparison throws for one item,
    ''' the outer Catch ends the loop and later items stay untranslated.
    ''' </summary>
    Private Sub TranslateFormNETComboBox(ByRef cb As ComboBox)
        Dim I As Integer
        Try
            If cb.Items IsNot Nothing Then
                For I = 0 To cb.Items.Count - 1
                    If Not cb.Items(I) Is Nothing Then
                        If cb.Items(I) Like "@*" Then
                            cb.Items(I) = FindKeyDescr(cb.Items(I))
                        End If
                    End If
                Next
            End If
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Column header text comes only from a column Tag starting with "@", and item text comes only
    ''' from the item Tag; subitems are not touched.
    ''' </summary>
    Private Sub TranslateFormNETListView(ByRef Lv As ListView)
        Dim I As Integer
        Dim J As Integer
        Try
            If Lv.Columns IsNot Nothing Then
                For I = 0 To Lv.Columns.Count - 1
                    If Lv.Columns(I).Tag IsNot Nothing Then
                        If Lv.Columns(I).Tag.ToString Like "@*" Then
                            Lv.Columns(I).Text = FindKeyDescr(Lv.Columns(I).Tag.ToString)
                        End If
                    End If
                Next
            End If
            ' Items are translated only when the list holds at most 500. With 501 or more, no item
            ' is visited, though the columns above are still translated. GetControlLanguageTags
            ' applies the same limit when collecting keys.
            If Lv.Items IsNot Nothing AndAlso Lv.Items.Count <= 500 Then
                For J = 0 To Lv.Items.Count - 1
                    If Lv.Items(J).Tag IsNot Nothing Then
                        If Lv.Items(J).Tag.ToString Like "@*" Then
                            Lv.Items(J).Text = FindKeyDescr(Lv.Items(J).Tag.ToString)
                        End If
                    End If
                Next
            End If
        Catch
        End Try


    End Sub
    ''' <summary>
    ''' Public so that a context menu strip can be translated on its own, but it reads the lookup
    ''' arrays left by an earlier Set call. Unlike the other strip walkers, each item's Tag handling
    ''' has its own Try, so one failing item does not stop the rest.
    ''' </summary>
    Public Sub TranslateFormNETContextMenuStripSet(ByRef mn As ContextMenuStrip)
        Dim strDescr As String
        Dim ddm As Object
        Try
            For Each ddm In mn.Items
                Try
                    If ddm.Tag IsNot Nothing Then
                        If ddm.Tag.ToString Like "@*" Then
                            strDescr = FindKeyDescr(ddm.Tag.ToString)
                            If strDescr <> "" Then
                                ddm.Text = strDescr
                            End If
                        ElseIf ddm.Text Like "@*" Then
                            strDescr = FindKeyDescr(ddm.Text)
                            If strDescr <> "" Then
                                ddm.Text = strDescr
                            End If
                        End If
                    End If
                Catch
                End Try
                Try
                    ' Submenus share TranslateFormNETSubMenuStripSet with menu strips and tool
                    ' strips.
                    If ddm.DropDownItems IsNot Nothing AndAlso ddm.DropDownItems.Count > 0 Then
                        TranslateFormNETSubMenuStripSet(ddm.DropDownItems)
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Applies the rules of TranslateFormNETToolStripSet to a menu strip's top-level items: a Tag
    ''' key is used first, a Text key only when a non-"@" Tag is set, and an empty description is
    ''' ignored.
    ''' </summary>
    Private Sub TranslateFormNETMenuStripSet(ByRef mn As MenuStrip)
        Dim strDescr As String
        ' Items are late-bound Objects, so separators, text boxes and combo boxes are accepted. For
        ' an item with no DropDownItems, the inner Try skips only the recursion for that item.
        Dim ddm As Object
        Try
            For Each ddm In mn.Items
                If ddm.Tag IsNot Nothing Then
                    If ddm.Tag.ToString Like "@*" Then
                        strDescr = FindKeyDescr(ddm.Tag.ToString)
                        If strDescr <> "" Then
                            ddm.Text = strDescr
                        End If
                    ElseIf ddm.Text Like "@*" Then
                        strDescr = FindKeyDescr(ddm.Text)
                        If strDescr <> "" Then
                            ddm.Text = strDescr
                        End If
                    End If
                End If
                Try
                    If ddm.DropDownItems IsNot Nothing AndAlso ddm.DropDownItems.Count > 0 Then
                        TranslateFormNETSubMenuStripSet(ddm.DropDownItems)
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Collects keys into the caller's string passed ByRef, so GetControlLanguageTags receives them
    ''' without a return value; nested drop-downs append through TranslateFormNETSubMenuStripGet.
    ''' </summary>
    Private Sub TranslateFormNETMenuStripGet(ByRef mn As MenuStrip, ByRef LangKeyList As String)
        Dim ddm As Object
        Try
            For Each ddm In mn.Items
                If ddm.Tag IsNot Nothing Then
                    If ddm.Tag.ToString Like "@*" Then
                        AddToList(LangKeyList, ddm.Tag.ToString)
                    ElseIf ddm.Text Like "@*" Then
                        AddToList(LangKeyList, ddm.Text)
                    End If
                End If
                Try
                    If ddm.DropDownItems IsNot Nothing AndAlso ddm.DropDownItems.Count > 0 Then
                        TranslateFormNETSubMenuStripGet(ddm.DropDownItems, LangKeyList)
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Recursive walker shared by every strip Set method. It reaches drop-downs at any depth by
    ''' calling itself for each item that has child items.
    ''' </summary>
    Private Sub TranslateFormNETSubMenuStripSet(ByRef items As ToolStripItemCollection)
        Dim strDescr As String
        Dim ddm As Object
        Try
            For Each ddm In items
                If ddm.Tag IsNot Nothing Then
                    If ddm.Tag.ToString Like "@*" Then
                        strDescr = FindKeyDescr(ddm.Tag.ToString)
                        If strDescr <> "" Then
                            ddm.Text = strDescr
                        End If
                    ElseIf ddm.Text Like "@*" Then
                        strDescr = FindKeyDescr(ddm.Text)
                        If strDescr <> "" Then
                            ddm.Text = strDescr
                        End If
                    End If
                End If
                Try
                    If ddm.DropDownItems IsNot Nothing AndAlso ddm.DropDownItems.Count > 0 Then
                        TranslateFormNETSubMenuStripSet(ddm.DropDownItems)
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Recursive key collector for drop-down items; keys are appended in depth-first order, each
    ''' parent item before its children.
    ''' </summary>
    Private Sub TranslateFormNETSubMenuStripGet(ByRef items As ToolStripItemCollection, ByRef LangKeyList As String)
        Dim ddm As Object
        Try
            For Each ddm In items
                If ddm.Tag IsNot Nothing Then
                    If ddm.Tag.ToString Like "@*" Then
                        AddToList(LangKeyList, ddm.Tag.ToString)
                    ElseIf ddm.Text Like "@*" Then
                        AddToList(LangKeyList, ddm.Text)
                    End If
                End If
                Try
                    If ddm.DropDownItems IsNot Nothing AndAlso ddm.DropDownItems.Count > 0 Then
                        TranslateFormNETSubMenuStripGet(ddm.DropDownItems, LangKeyList)
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Recursive body of WinControlsSetDescriptions for nested controls, using the fields its
    ''' caller already set. Tag translation and type dispatch share one Try, so an exception from
    ''' the Tag lookup also skips the list, combo or strip handling of that control.
    ''' </summary>
    Private Sub SetSubControls(ByVal oc As Control)
        Dim ctr As Control
        For Each ctr In oc.Controls
            Try
                If TypeName(ctr.Tag) = "String" Then
                    If ctr.Tag.ToString Like "@*" Then
                        ctr.Text = FindKeyDescr(ctr.Tag)
                    End If
                End If
                Select Case TypeName(ctr)
                    Case "ListView"
                        TranslateFormNETListView(ctr)
                    Case "ComboBox"
                        TranslateFormNETComboBox(ctr)
                    Case "MenuStrip"
                        TranslateFormNETMenuStripSet(ctr)
                    Case "ToolStrip"
                        TranslateFormNETToolStripSet(ctr)
                End Select
            Catch
            End Try
            Try
                If ctr.ContextMenuStrip.Name IsNot Nothing Then
                    TranslateFormNETContextMenuStripSet(ctr.ContextMenuStrip)
                End If
            Catch
            End Try
            ' Recursion continues into every child that has children of its own, outside any Try.
            If ctr.Controls.Count > 0 Then
                SetSubControls(ctr)
            End If
        Next
    End Sub
    Private Function FindKeyDescr(ByVal LangKey As String) As String
        Dim I As Integer

        For I = 0 To UBound(_LangKeyList)
            If LangKey = _LangKeyList(I) Then
                Return _LangDescList(I)
            End If
        Next
        Return "!!" & LangKey

    End Function
    ''' <summary>
    ''' Collects keys from a control collection without lookup arrays and without changing any
    ''' control. Each control adds its own keys, then those of its descendants, all tab-joined and
    ''' split at the end. When nothing is found, Split returns a one-element array holding a
    ''' zero-length string rather than an empty array; duplicate keys are kept.
    ''' </summary>
    Public Function WinControlsGetKeys(ByRef pControl As Control.ControlCollection) As String()
        Dim oc As Control
        Dim retData As String = ""
        For Each oc In pControl

            AddToList(retData, GetControlLanguageTags(oc))
            If oc.Controls.Count > 0 Then
                AddToList(retData, GetControlSubKeys(oc))
            End If
        Next
        Return Split(retData, Chr(9))
    End Function

    ''' <summary>
    ''' Mirrors WinFormSetDescriptions for key collection: the form Tag (String type only), the
    ''' classic main menu at all depths, the classic context menu, then every control tree. Unlike
    ''' the Set path, each part is wrapped in Try, so a failure yields a shorter list instead of an
    ''' exception.
    ''' </summary>
    Public Function WinFormGetKeys(ByRef pForm As Form) As String()

        Dim mn As MenuItem
        Dim strTag As String
        Dim oc As Control
        Dim retData As String = ""

        If TypeName(pForm.Tag) = "String" Then
            If pForm.Tag Like "@*" Then
                AddToList(retData, pForm.Tag)
            End If
        End If

        Try
            If pForm.Menu IsNot Nothing Then
                For Each mn In pForm.Menu.MenuItems
                    strTag = ""
                    If mn.Tag IsNot Nothing Then
                        strTag = mn.Tag.ToString
                    End If
                    If strTag Like "@*" Then
                        AddToList(retData, strTag)
                    ElseIf mn.Text Like "@*" Then
                        AddToList(retData, mn.Text)
                    End If
                    If mn.MenuItems.Count > 0 Then
                        AddToList(retData, GetMenuItemKeys(mn))
                    End If
                Next
            End If
        Catch
        End Try
        Try
            If pForm.ContextMenu IsNot Nothing Then
                AddToList(retData, GetContextMenuKeys(pForm.ContextMenu))
            End If
        Catch
        End Try

        Try
            For Each oc In pForm.Controls
                Try
                    AddToList(retData, GetControlLanguageTags(oc))
                    If oc.Controls.Count > 0 Then
                        AddToList(retData, GetControlSubKeys(oc))
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
        Return Split(retData, Chr(9))
    End Function
    Private Sub AddToList(ByRef KeyList As String, ByVal Value As String)
        If KeyList = "" Or KeyList Is Nothing Then
            KeyList = Value
        Else
            If Value <> "" Then
                KeyList = KeyList & Chr(9) & Value
            End If
        End If
    End Sub
    ''' <summary>
    ''' Depth-first key collection for all descendants of oc; on an exception it returns the keys
    ''' gathered so far instead of throwing.
    ''' </summary>
    Private Function GetControlSubKeys(ByRef oc As Control) As String
        Dim ctr As Control
        Dim strRet As String = ""
        Try
            For Each ctr In oc.Controls
                AddToList(strRet, GetControlLanguageTags(ctr))
                If ctr.Controls.Count > 0 Then
                    AddToList(strRet, GetControlSubKeys(ctr))
                End If
            Next
            Return strRet
        Catch ex As Exception
            Return strRet
        End Try
    End Function
    ''' <summary>
    ''' Gathers one control's keys in a fixed order: classic context menu, context menu strip,
    ''' type-specific items, then the control's own Tag. The outer Try returns whatever was gathered
    ''' if an unguarded step fails.
    ''' </summary>
    Private Function GetControlLanguageTags(ByRef oc As Control) As String
        Dim strRet As String = ""

        Try
            Try
                If oc.ContextMenu IsNot Nothing Then
                    AddToList(strRet, GetContextMenuKeys(oc.ContextMenu))
                End If
            Catch
            End Try
            Try
                If oc.ContextMenuStrip IsNot Nothing Then
                    If oc.ContextMenuStrip.Name IsNot Nothing Then
                        AddToList(strRet, GetContextMenuStripKeys(oc.ContextMenuStrip))
                    End If
                End If
            Catch
            End Try
            ' Every case, TextBox and ListView included, falls through to the Tag check at the end.
            Select Case TypeName(oc)
                Case "TextBox"
                    Exit Select
                Case "ListView"
                    Try
                        Dim LV As ListView = oc
                        Dim I As Integer
                        Dim J As Integer
                        If LV.Columns IsNot Nothing Then
                            For I = 0 To LV.Columns.Count - 1
                                If LV.Columns(I).Tag IsNot Nothing Then
                                    If LV.Columns(I).Tag.ToString Like "@*" Then
                                        AddToList(strRet, LV.Columns(I).Tag.ToString)
                                    End If
                                End If
                            Next
                        End If
                        If LV.Items IsNot Nothing AndAlso LV.Items.Count <= 500 Then
                            For J = 0 To LV.Items.Count - 1
                                If LV.Items(J).Tag IsNot Nothing Then
                                    If LV.Items(J).Tag.ToString Like "@*" Then
                                        AddToList(strRet, LV.Items(J).Tag.ToString)
                                    End If
                                End If
                            Next
                        End If
                    Catch
                    End Try
                    Exit Select
                Case "ComboBox"
                    Try
                        Dim cb As ComboBox = oc
                        Dim I As Integer
                        If cb.Items IsNot Nothing Then
                            For I = 0 To cb.Items.Count - 1
                                If Not cb.Items(I) Is Nothing Then
                                    ' An item counts as a key when its string form starts with
                                    ' "@"; the key itself is added, not a description.
                                    If cb.Items(I) Like "@*" Then
                                        AddToList(strRet, cb.Items(I))
                                    End If
                                End If
                            Next
                        End If
                    Catch
                    End Try
                Case "MenuStrip"
                    ' The strip collectors append directly into strRet through their ByRef
                    ' parameter.
                    TranslateFormNETMenuStripGet(oc, strRet)
                Case "ToolStrip"
                    TranslateFormNETToolStripGet(oc, strRet)
            End Select
            Try
                Dim strTag As String = ""
                ' Only a Tag of exact type String is collected here, matching SetSubControls but
                ' stricter than the top-level loop of WinControlsSetDescriptions, which accepts
                ' any Tag through ToString.
                If TypeName(oc.Tag) = "String" Then
                    strTag = oc.Tag.ToString
                    If strTag Like "@*" Then

                        AddToList(strRet, strTag)
                    End If
                End If
            Catch
            End Try
            Return strRet
        Catch
            Return strRet
        End Try
    End Function

    ''' <summary>
    ''' Collects classic context menu keys with Tag-then-Text precedence, where an untagged item
    ''' still contributes an "@" Text. The list is built inline instead of with AddToList, with the
    ''' same result because matched keys are never empty. The submenu check sits outside the inner
    ''' Try, so a failure there ends the loop through the outer Catch and returns the keys gathered
    ''' so far.
    ''' </summary>
    Private Function GetContextMenuKeys(ByRef cm As ContextMenu) As String
        Dim strRet As String = ""
        Try
            For Each mnItem As MenuItem In cm.MenuItems
                Try
                    Dim strTag As String = ""
                    If mnItem.Tag IsNot Nothing Then
                        strTag = mnItem.Tag.ToString
                    End If

                    If strTag Like "@*" Then
                        If strRet = "" Then
                            strRet = strTag
                        Else
                            strRet = strRet & Chr(9) & strTag
                        End If
                    ElseIf mnItem.Text Like "@*" Then
                        If strRet = "" Then
                            strRet = mnItem.Text
                        Else
                            strRet = strRet & Chr(9) & mnItem.Text
                        End If
                    End If
                Catch
                End Try

                If mnItem.MenuItems.Count > 0 Then
                    AddToList(strRet, GetMenuItemKeys(mnItem))
                End If
            Next
            Return strRet
        Catch
            Return strRet
        End Try
    End Function


    ''' <summary>
    ''' An untagged item's "@" Text is collected here. TranslateFormNETContextMenuStripSet reads
    ''' Text only when a Tag is set, so such a key can appear in the list yet is not translated by
    ''' that method. Drop-down keys are appended to strRet directly by
    ''' TranslateFormNETSubMenuStripGet.
    ''' </summary>
    Private Function GetContextMenuStripKeys(ByRef cm As ContextMenuStrip) As String
        Dim strRet As String = ""
        Dim mnItem As Object

        Try
            For Each mnItem In cm.Items
                Try
                    Dim strTag As String = ""
                    If mnItem.Tag IsNot Nothing Then
                        strTag = mnItem.Tag.ToString
                    End If

                    If strTag Like "@*" Then
                        If strRet = "" Then
                            strRet = strTag
                        Else
                            strRet = strRet & Chr(9) & strTag
                        End If
                    ElseIf mnItem.Text Like "@*" Then
                        If strRet = "" Then
                            strRet = mnItem.Text
                        Else
                            strRet = strRet & Chr(9) & mnItem.Text
                        End If
                    End If
                Catch
                End Try
                Try
                    If mnItem.DropDownItems IsNot Nothing AndAlso mnItem.DropDownItems.Count > 0 Then
                        TranslateFormNETSubMenuStripGet(mnItem.DropDownItems, strRet)
                    End If
                Catch
                End Try
            Next
            Return strRet
        Catch
            Return strRet
        End Try
    End Function

    ''' <summary>
    ''' Recursive collector for a classic menu item's children at any depth, built like
    ''' GetContextMenuKeys; a parent's key precedes the keys of its children.
    ''' </summary>
    Private Function GetMenuItemKeys(ByRef parentItem As MenuItem) As String
        Dim strRet As String = ""
        Try
            For Each mnItem As MenuItem In parentItem.MenuItems
                Try
                    Dim strTag As String = ""
                    If mnItem.Tag IsNot Nothing Then
                        strTag = mnItem.Tag.ToString
                    End If

                    If strTag Like "@*" Then
                        If strRet = "" Then
                            strRet = strTag
                        Else
                            strRet = strRet & Chr(9) & strTag
                        End If
                    ElseIf mnItem.Text Like "@*" Then
                        If strRet = "" Then
                            strRet = mnItem.Text
                        Else
                            strRet = strRet & Chr(9) & mnItem.Text
                        End If
                    End If
                Catch
                End Try

                If mnItem.MenuItems.Count > 0 Then
                    AddToList(strRet, GetMenuItemKeys(mnItem))
                End If
            Next
            Return strRet
        Catch
            Return strRet
        End Try
    End Function


#End Region
End Class

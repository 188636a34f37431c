' Connects to the Agora engine and drives a SQL browsing tool over it. It opens a session and logs
' on, then fills a tree control with products, tables, branches and fields, each level loaded when
' needed. It shows the selected node's details in a property grid, runs SQL from an editor into a
' spreadsheet control, and searches the tree. Most engine calls read the shared Query, which holds
' product, table code and filters, so the order of tree, grid and field calls decides which table
' a call sees. Node Tags carry clsNodeProperties that later calls read back, and display flags
' persist in the current user's registry.
Imports Agora.Engine
Imports Agora.Engine.csEngineConstants
Imports Agora.Engine.csDtoQuery
Imports Agora.Engine.csDtoLookup
Imports Agora.Engine.csDtoLookupHierarchyListItem
Imports Agora.Engine.csDtoFieldItem
Imports Agora.Engine.csAlchemyConstants
Imports Agora.Engine.csDtoUser

Public Class clsCommon
    ''' <summary>
    ''' Gateway to the engine for the tree, grid, logon and SQL methods. AgoraLogon(Object) and
    ''' poAgora can replace it, and ShutdownEngine sets it to Nothing. After that, those methods
    ''' have no engine to call until a new gateway is supplied.
    ''' </summary>
    Dim oAgora As New Agora.Gateway.csAgora
    ''' <summary>
    ''' Property grid control that the Display...OnPropertyGrid methods fill through pgProperties.
    ''' RunSql disables it while a query runs.
    ''' </summary>
    Dim UserCtrlPropertyList As New UCPropertyList
    ''' <summary>
    ''' Both editor controls are built as fields with this instance passed in, so they exist before
    ''' the constructor body runs and can call back into this class. The tree methods fill
    ''' tvFentenoListNew; RunSql and DisplaySQLResults use the SQL editor.
    ''' </summary>
    Dim UserCtrlFentenoListNEW As New UCFentenoListNew(Me)
    Dim UserCtrlSQLEditor As New UCSQLEditor(Me)
    ''' <summary>
    ''' Mode handed to each new csDtoQueryItem that GetTableListNEW builds. Both overloads of
    ''' GetProductListNEW reset it to qm_mode_none, and pQueryMode exposes it typed as Object.
    ''' </summary>
    Private QueryMode As LS_QUERY_MODE = LS_QUERY_MODE.qm_mode_none
    Dim QType As New LS_QUERY_MODE
    ''' <summary>
    ''' Shared query. GetTableListNEW replaces it for each product expansion, and several methods
    ''' overwrite its TableCode. MandatoryFiltersGet, Tree.ListGet, DetailsGet, FieldDetailsGet and
    ''' FieldLookupGet read it, so each call sees whatever table the last writer left.
    ''' RefreshTreeNEW sets it to Nothing.
    ''' </summary>
    Private Query As csDtoQueryItem
    ''' <summary>
    ''' Second query that GetFieldListNEW builds only when a table needs table-modifier or parameter
    ''' values. It is set to Nothing at the start and at the end of that method.
    ''' </summary>
    Private QueryTmp As New csDtoQueryItem
    Dim SQLEditorForm As New Form
    ''' <summary>
    ''' When set, RunSql raises SQLDebug and shows the engine's debug info after a query that
    ''' returned active debug data.
    ''' </summary>
    Dim ShowDebugWindow As Boolean
    Dim ShowParameters As Boolean
    ''' <summary>
    ''' Chooses between plain descriptions and captions that include code paths when nodes are built
    ''' and when ChangeTreeCodePath relabels them. Read from the registry at construction.
    ''' </summary>
    Dim HideCodePath As Boolean
    Dim HidePropPane As Boolean
    ''' <summary>
    ''' Passed to Table.LookupGet, so GetTableListNEW also lists hidden tables when this is set.
    ''' </summary>
    Private ShowHiddenTables As Boolean = False
    ''' <summary>
    ''' Controls of the SQL editor form, set through pSQLEditorFormControls. ExecuteSQL passes them
    ''' to RunSql.
    ''' </summary>
    Private SQLEditorFormControls As Control.ControlCollection
    ''' <summary>
    ''' Lookup window that SuperfieldsAsHierarchyList and GetTableModSuperValuesList create anew on
    ''' each call and reach through pLookupWindow.
    ''' </summary>
    Private LookupForm As frmLookupWindow
    Private FindForm As frmFind
    ''' <summary>
    ''' Text searched by StartFindText, FindNextNEW and FindTextCheck, and used to prefill the find
    ''' window.
    ''' </summary>
    Private FindText As String = ""
    ''' <summary>
    ''' Together with chkFindMatchWholeWord, picks one of the four comparisons in FindTextCheck.
    ''' </summary>
    Private chkFindMatchCase As Boolean = False
    Private chkFindMatchWholeWord As Boolean = False
    Private SQLString As String
    Dim LogonUserName As String

    ''' <summary>
    ''' Raised by RunSql just before execution, after parameter values have been substituted and SET
    ''' DEBUG ON has been ensured. The SQL text itself is not passed.
    ''' </summary>
    Public Event BeforeSQLExecute(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Carries rs.Debug.SqlStatement, the statement text that comes back in the record set's debug
    ''' data.
    ''' </summary>
    Public Event SQLDebug(ByVal sender As Object, ByVal e As System.EventArgs, ByVal SQL As String)

    ''' <summary>
    ''' The controls in the field initializers already exist when this runs. Loading the registry
    ''' flags here makes HideCodePath and ShowParameters hold their saved values before any tree or
    ''' SQL method runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call GetVariablesFromRegistry()
    End Sub

#Region "Loading the engine"

    ''' <summary>
    ''' Starts an engine session at WebServiceURL for the data-link application and stores the
    ''' session id in common.SessionID. The client name sent is product/computer@domain:user, for
    ''' example App/PC1@DOM:user1. A refusal shows the engine's message, clears the id and returns
    ''' False. An exception is reported through the engine's debug window and also returns False.
    ''' Returns True only when SessionStart succeeded.
    ''' </summary>
    Public Function AgoraWebServiceConnect(ByVal WebServiceURL As String) As Boolean
        Dim SessionState As String
        Dim AgoraMessage As String
        SessionState = ""
        AgoraMessage = ""

        Dim Appname As String = Application.ProductName & "/" & _
                                SystemInformation.ComputerName & "@" & _
                                SystemInformation.UserDomainName & ":" & _
                                SystemInformation.UserName
        Try
            AgoraWebServiceConnect = False

            If oAgora.System.SessionStart(csEngineConstants.LS_APPLICATION.ap_DataLinker, _
                                          AgoraMessage, WebServiceURL, Appname) = False Then
                MsgBox(AgoraMessage, MsgBoxStyle.Critical, "Datalink SQL")
                common.SessionID = ""
                AgoraWebServiceConnect = False
                Exit Function
            Else
                common.SessionID = oAgora.System.SessionID()
                AgoraWebServiceConnect = True
            End If
            Exit Function
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            AgoraWebServiceConnect = False
        End Try
    End Function

    ''' <summary>
    ''' Adopts a gateway object that is already set up instead of logging on here. A Nothing
    ''' argument leaves the current gateway in place and returns the function's default, False.
    ''' </summary>
    Public Function AgoraLogon(ByVal AgoraObj As Object) As Boolean
        If AgoraObj Is Nothing = False Then
            oAgora = AgoraObj
            AgoraLogon = True
        End If
    End Function

    ''' <summary>
    ''' Logs on either through the engine's logon form (SilentMode False) or silently with the given
    ''' credentials. It then starts the Fenteno system. Both steps must succeed for True. A
    ''' cancelled form, a refused logon, a failed start or an exception each return False, and every
    ''' case except the cancelled form first shows a message.
    ''' </summary>
    Public Function AgoraLogon(ByVal SilentMode As Boolean, Optional ByVal username As String = "", Optional ByVal passw As String = "") As Boolean
        Dim ErrMsg As String
        Dim CultureID As String
        Try
            AgoraLogon = False
            Dim ofrmAgoraLogon As New Agora.CommonUI.UserLogon(oAgora)
            If SilentMode = False Then
                If ofrmAgoraLogon.Show() = False Then
                    AgoraLogon = False
                    Exit Function
                End If
            Else
                ' Any result but OK is a failed logon, and ErrMsg carries the reason.
                If oAgora.Users.Logon(username, passw, LS_USER_VALIDATE_MODE.VALIDATE_MODE_NONE, 0, ErrMsg, CultureID) <> LS_USER_VALIDATE.OK Then
                    MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Error User Logon")
                    AgoraLogon = False
                    Exit Function
                End If
            End If

            ' A successful logon is not enough on its own: Fenteno.System.Start must also succeed,
            ' and its ErrMsg is shown when it does not.
            If oAgora.Fenteno.System.Start(ErrMsg) = False Then
                MsgBox(ErrMsg, MsgBoxStyle.Critical, "Error User Logon")
                AgoraLogon = False
                Exit Function
            End If

            AgoraLogon = True
            Exit Function
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            AgoraLogon = False
        End Try
    End Function

    ''' <summary>
    ''' Logs the current user off with a note built from the user code, then shuts down the session.
    ''' It then clears the editor form, query state, controls, gateway and find form through their
    ''' property setters. Afterwards oAgora is Nothing, so any later engine call on this instance
    ''' needs a new gateway from poAgora or AgoraLogon(Object).
    ''' </summary>
    Public Sub ShutdownEngine()
        Dim SessionStatus As String
        Try
            SessionStatus = ""
            Call oAgora.Users.Logoff(oAgora.Users.LogonUserCode, oAgora.Users.LogonUserCode & " User Log Off", "")
            Call oAgora.System.SessionShutdown(SessionStatus)
            pSQLEditorForm = Nothing
            pQType = Nothing
            pQueryMode = Nothing
            pUserCtrlPropertyList = Nothing
            pUserCtrlFentenoListNEW = Nothing
            pUserCtrlSQLEditor = Nothing
            poAgora = Nothing
            pFindForm = Nothing

        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
#End Region

#Region "NEW TREEVIEW"

    ''' <summary>
    ''' Rebuilds the tree with one root per product returned by Product.ListGet. Each root is tagged
    ''' with a clsNodeProperties of category nd_fenteno that holds the product item. Demo and denied
    ''' products get a suffix and a colour. Every product that is not denied gets a "..." child,
    ''' which gives the node an expand sign and marks it as not yet loaded.
    ''' </summary>
    Public Sub GetProductListNEW()
        Try
            Dim BIcon As System.Drawing.Image
            Dim n As Short
            Dim j As Integer
            Dim oProductList As csDtoProductList
            Dim d As clsNodeProperties
            Dim RootNODE As New TreeNode
            Dim RootNODETEMP As New TreeNode
            Dim TextAdd As String

            Application.UseWaitCursor = True
            Application.DoEvents()

            oProductList = oAgora.Fenteno.Product.ListGet(True)
            With UserCtrlFentenoListNEW
                .LeftImageList.Images.Clear()
                .tvFentenoListNew.Nodes.Clear()

                ' The base images are copied first, so branding icons are appended after them and
                ' the base indexes, including the fallback index 8, keep pointing at the same
                ' pictures.
                For j = 0 To UserCtrlFentenoListNEW.imgList.Images.Count - 1
                    .LeftImageList.Images.Add(UserCtrlFentenoListNEW.imgList.Images(j))
                Next
            End With

            ' Example of icon indexes: with N base images, the first product that has an icon gets
            ' index N and the next one N + 1; products without an icon share index 8.
            For n = 0 To UBound(oProductList.Item)
                RootNODETEMP = New TreeNode
                RootNODE = New TreeNode
                d = New clsNodeProperties
                TextAdd = ""

                UserCtrlFentenoListNEW.tvFentenoListNew.Nodes.Add(RootNODETEMP)
                d.Category = csEngineConstants.LS_DATALINK_TREE_NODE_CATEGORY.nd_fenteno
                d.ProductCode = oProductList.Item(n).Code
                ' Demo mode is tested first, so a product flagged both ways is labelled and
                ' coloured as demo. It still gets no "..." child, because the later child step
                ' tests Denied on its own.
                If oProductList.Item(n).Permissions.DemoMode = True Then
                    TextAdd = " (" & oAgora.Culture.TransMes("@DEMO_MODE") & ")"
                    RootNODETEMP.ForeColor = System.Drawing.Color.SteelBlue
                ElseIf oProductList.Item(n).Permissions.Denied = True Then
                    TextAdd = " (" & oAgora.Culture.TransMes("@ACCESS_DEN") & ")"
                    RootNODETEMP.ForeColor = System.Drawing.Color.Gray
                End If
                d.FentenoDetails = oProductList.Item(n)
                RootNODETEMP.Text = oProductList.Item(n).Code & " / " & oProductList.Item(n).Description _
                & IIf(TextAdd <> "", TextAdd, "")
                RootNODETEMP.Tag = d
                If Not oProductList.Item(n).Branding.IconSmall Is Nothing Then
                    ' The branding bytes are read as an image through a MemoryStream. Bytes that
                    ' do not form an image raise an exception, which ends the loop with only the
                    ' products added so far.
                    BIcon = Drawing.Image.FromStream(New IO.MemoryStream(oProductList.Item(n).Branding.IconSmall))
                    UserCtrlFentenoListNEW.LeftImageList.Images.Add(BIcon)
                    RootNODETEMP.SelectedImageIndex = UserCtrlFentenoListNEW.LeftImageList.Images.Count - 1
                    RootNODETEMP.ImageIndex = UserCtrlFentenoListNEW.LeftImageList.Images.Count - 1
                Else
                    RootNODETEMP.SelectedImageIndex = 8
                    RootNODETEMP.ImageIndex = 8
                End If

                If oProductList.Item(n).Permissions.Denied = True Then

                Else
                    ' The "..." text is the placeholder that RemoveDummyNEW and CleanUpTree look
                    ' for.
                    RootNODE.Text = "..."

                    RootNODETEMP.Nodes.AddRange(New TreeNode() {RootNODE})
                End If
            Next
            ' Resets the mode, so the next GetTableListNEW builds its query with qm_mode_none.
            QueryMode = LS_QUERY_MODE.qm_mode_none

            Application.UseWaitCursor = False
            Application.DoEvents()

        Catch ex As Exception
            Application.UseWaitCursor = False
            Application.DoEvents()
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tree for one product found by code, tagged the same way as in the list overload.
    ''' When SuperField is given, it loads that product's tables at once through GetTableListNEW in
    ''' AutoList mode, filtered by SuperField = SuperFieldValue. It then marks the root as expanded
    ''' once and expanded, and expands it, so no superfield prompt is shown. An empty SuperField
    ''' leaves the root collapsed with its placeholder.
    ''' </summary>
    Public Sub GetProductListNEW(ByVal ProductCode As String, ByVal SuperField As String, _
                                 ByVal SuperFieldValue As String)
        Try
            Dim BIcon As System.Drawing.Image
            Dim n As Integer
            Dim oProductItem As csDtoProductItem
            Dim d As clsNodeProperties
            Dim RootNODETEMP As New TreeNode
            Dim RootNODE As New TreeNode
            Dim TextAdd As String
            Application.UseWaitCursor = True
            Application.DoEvents()

            oProductItem = oAgora.Fenteno.Product.Find(ProductCode, True)
            With UserCtrlFentenoListNEW
                .LeftImageList.Images.Clear()
                .tvFentenoListNew.Nodes.Clear()

                For n = 0 To UserCtrlFentenoListNEW.imgList.Images.Count - 1
                    .LeftImageList.Images.Add(UserCtrlFentenoListNEW.imgList.Images(n))
                Next
            End With

            RootNODETEMP = New TreeNode
            RootNODE = New TreeNode
            d = New clsNodeProperties
            TextAdd = ""

            UserCtrlFentenoListNEW.tvFentenoListNew.Nodes.Add(RootNODETEMP)
            d.Category = csEngineConstants.LS_DATALINK_TREE_NODE_CATEGORY.nd_fenteno
            d.ProductCode = oProductItem.Code
            If oProductItem.Permissions.DemoMode = True Then
                TextAdd = " (" & oAgora.Culture.TransMes("@DEMO_MODE") & ")"
                RootNODETEMP.ForeColor = System.Drawing.Color.SteelBlue
            ElseIf oProductItem.Permissions.Denied = True Then
                TextAdd = " (" & oAgora.Culture.TransMes("@ACCESS_DEN") & ")"
                RootNODETEMP.ForeColor = System.Drawing.Color.Gray
            End If
            d.FentenoDetails = oProductItem
            RootNODETEMP.Text = oProductItem.Code & " / " & oProductItem.Description _
            & IIf(TextAdd <> "", TextAdd, "")
            RootNODETEMP.Tag = d
            If Not oProductItem.Branding.IconSmall Is Nothing Then
                BIcon = Drawing.Image.FromStream(New IO.MemoryStream(oProductItem.Branding.IconSmall))
                UserCtrlFentenoListNEW.LeftImageList.Images.Add(BIcon)
                RootNODETEMP.SelectedImageIndex = UserCtrlFentenoListNEW.LeftImageList.Images.Count - 1
                RootNODETEMP.ImageIndex = UserCtrlFentenoListNEW.LeftImageList.Images.Count - 1
            Else
                RootNODETEMP.SelectedImageIndex = 8
                RootNODETEMP.ImageIndex = 8
            End If

            If oProductItem.Permissions.Denied = True Then

            Else
                RootNODE.Text = "..."

                RootNODETEMP.Nodes.AddRange(New TreeNode() {RootNODE})
            End If

            QueryMode = LS_QUERY_MODE.qm_mode_none

            If SuperField <> "" Then
                GetTableListNEW(UserCtrlFentenoListNEW.tvFentenoListNew.Nodes(0), True, SuperField, SuperFieldValue)
                ' The flags are recorded in the root's Tag so the state shows that tables are
                ' already loaded. RefreshTreeNEW later resets ExpandedOnce to False when it clears
                ' them.
                SetTvExpandedOnceTag(UserCtrlFentenoListNEW.tvFentenoListNew.Nodes(0), True)
                SetTvExpandedTag(UserCtrlFentenoListNEW.tvFentenoListNew.Nodes(0), True)
                UserCtrlFentenoListNEW.tvFentenoListNew.Nodes(0).Expand()
            End If

            Application.UseWaitCursor = False
            Application.DoEvents()

        Catch ex As Exception
            Application.UseWaitCursor = False
            Application.DoEvents()
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the children of a product node with its tables. It builds a new shared Query for
    ''' the node's product, applies a superfield filter when there is one, and asks Table.LookupGet
    ''' for the table lookup. A hierarchy lookup becomes a nested tree and a fixed list becomes a
    ''' flat list, and each new node gets a "..." child for later loading. Returns False on a
    ''' cancelled or failed superfield choice, on engine messages or on an exception, and True when
    ''' done or when superfield value nodes were shown instead.
    ''' </summary>
    Public Function GetTableListNEW(ByVal trFentenoListSelectedItem As TreeNode, Optional ByVal AutoList As Boolean = False, Optional ByVal SuperF As String = "", Optional ByVal SuperFValue As String = "") As Boolean
        Dim i As Integer
        Dim Depth As Int16
        Dim NodeCaption As String
        Dim oFeedBackList As csDtoQueryFeedBackList
        Dim oFixedLookup As csDtoLookupFixedList
        Dim oLookup As New csDtoLookup
        Dim oHierLookup As csDtoLookupHierarchyList
        Dim oFeedBackList2 As csDtoQueryFeedBackList
        Dim oFieldList As csDtoFieldList = Nothing
        ' Holds the latest node at each depth of a hierarchy lookup. An item of depth d is added
        ' under oNodes(d - 1), so depths run from 0 to 20.
        Dim oNodes(20) As TreeNode
        Dim PropertyList As New clsNodeProperties
        Dim pbar As New frmProgress(Me)
        Dim SuperFCheck As Boolean
        ' The node's Tag must be a clsNodeProperties; its ProductCode selects the product for the
        ' new Query.
        PropertyList = trFentenoListSelectedItem.Tag
        GetTableListNEW = True
        Try
            Application.UseWaitCursor = True
            Application.DoEvents()

            ' A fresh Query replaces the shared one and drops any table code and filters left by
            ' earlier calls, so everything below starts from the product alone.
            Query = New csDtoQueryItem(QueryMode, PropertyList.ProductCode, "")
            ' AutoList False is the interactive path that asks the engine for superfields.
            ' AutoList True, used by the product overload, takes SuperF and SuperFValue as given
            ' and adds a filter only when both are non-empty.
            If AutoList = False Then
                common.SuperField = GetSuperfield()

                If common.SuperField <> "" Then
                    ' "hierarchy" and "hierarchyCancel" are the two words
                    ' SuperfieldsAsHierarchyList returns after its window closes. Any other
                    ' non-empty text from GetSuperfield is a superfield code path.
                    If common.SuperField = "hierarchy" Then
                        If InStr(trFentenoListSelectedItem.Text, "[") = 0 Then
                            ' The chosen value is read from the first filter in the shared Query.
                            ' It is shown in brackets after the caption, or it replaces an
                            ' existing bracketed part, so "P1 / Sales [A]" with value B becomes
                            ' "P1 / Sales [B]".
                            trFentenoListSelectedItem.Text = trFentenoListSelectedItem.Text + " [" + Query.FilterList.Item(0).Value(0) + "]"
                        Else
                            trFentenoListSelectedItem.Text = Mid(trFentenoListSelectedItem.Text, 1, InStr(trFentenoListSelectedItem.Text, "[") - 1) + "[" + Query.FilterList.Item(0).Value(0) + "]"
                        End If
                    ElseIf common.SuperField = "hierarchyCancel" Then
                        Return False
                    Else
                        ' GetSuperValuesList fills this node with one child per superfield value
                        ' and returns "Y". That ends this call with True before any table lookup.
                        ' An empty result means it failed or found no values.
                        common.SuperFieldValues = GetSuperValuesList(trFentenoListSelectedItem)
                        If common.SuperFieldValues = "" Then
                            Return False
                        ElseIf common.SuperFieldValues = "Y" Then
                            Return True
                        Else
                            Query.FilterList.Add(common.SuperField, common.SuperFieldValues, "")
                            ' When the caption carries the demo or denied suffix, the bracketed
                            ' value goes before it. With translated demo text T, "P1 / Sales (T)"
                            ' becomes "P1 / Sales [X] - (T)". A later value Y replaces everything
                            ' from the "[" onward, giving "P1 / Sales [Y] - (T)".
                            If InStr(trFentenoListSelectedItem.Text, "(" & oAgora.Culture.TransMes("@DEMO_MODE") & ")") Then
                                If InStr(trFentenoListSelectedItem.Text, "[") = 0 Then
                                    trFentenoListSelectedItem.Text = Mid(trFentenoListSelectedItem.Text, 1, InStr(trFentenoListSelectedItem.Text, "(") - 1) + "[" + common.SuperFieldValues + "] - (" + oAgora.Culture.TransMes("@DEMO_MODE") + ")"
                                Else
                                    trFentenoListSelectedItem.Text = Mid(trFentenoListSelectedItem.Text, 1, InStr(trFentenoListSelectedItem.Text, "[") - 1) + "[" + common.SuperFieldValues + "] - (" + oAgora.Culture.TransMes("@DEMO_MODE") + ")"
                                End If
                            ElseIf InStr(trFentenoListSelectedItem.Text, "(" & oAgora.Culture.TransMes("@ACCESS_DEN") & ")") Then
                                If InStr(trFentenoListSelectedItem.Text, "[") = 0 Then
                                    trFentenoListSelectedItem.Text = Mid(trFentenoListSelectedItem.Text, 1, InStr(trFentenoListSelectedItem.Text, "(") - 1) + "[" + common.SuperFieldValues + "] - (" + oAgora.Culture.TransMes("@ACCESS_DEN") + "}"
                                Else
                                    trFentenoListSelectedItem.Text = Mid(trFentenoListSelectedItem.Text, 1, InStr(trFentenoListSelectedItem.Text, "[") - 1) + "[" + common.SuperFieldValues + "] - (" + oAgora.Culture.TransMes("@ACCESS_DEN") + "}"
                                End If
                            Else
                                If InStr(trFentenoListSelectedItem.Text, "[") = 0 Then
                                    trFentenoListSelectedItem.Text = trFentenoListSelectedItem.Text + " [" + common.SuperFieldValues + "]"
                                Else
                                    trFentenoListSelectedItem.Text = Mid(trFentenoListSelectedItem.Text, 1, InStr(trFentenoListSelectedItem.Text, "[") - 1) + "[" + common.SuperFieldValues + "]"
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                If SuperF <> "" And SuperFValue <> "" Then
                    Query.FilterList.Add(SuperF, SuperFValue, "")
                End If
            End If

            ' The engine fills oLookup with the table lookup for the product and filters in Query.
            ' ShowHiddenTables decides whether hidden tables are included.
            oFeedBackList = oAgora.Fenteno.Table.LookupGet(Query, oLookup, ShowHiddenTables)

            ' Each feedback message is shown, with the wait cursor switched off first. A
            ' structure-version-mismatch message ends the function at once with the True set at
            ' its top; any other messages end it with False.
            If Not oFeedBackList.Item Is Nothing Then
                Application.UseWaitCursor = False
                For i = 0 To UBound(oFeedBackList.Item)
                    Microsoft.VisualBasic.MsgBox(oFeedBackList.Item(i).UserMessage)
                    If oFeedBackList.Item(i).Category = LS_DATALINK_USER_MESSAGE_CATEGORY.um_structure_version_mismatch Then
                        Exit Function
                    End If
                Next
                Return False
            End If

            ' The old children, including the placeholder, are removed only after the lookup
            ' succeeded, so a failed lookup leaves the node as it was.
            trFentenoListSelectedItem.Nodes.Clear()
            'TREE ------------------------------------
            Select Case oLookup.Category

                Case LS_LOOKUP_CATEGORY.lk_category_hierarchy

                    ''      ========
                    ''      TREEVIEW
                    ''      ========
                    oHierLookup = oLookup.Details
                    Application.DoEvents()

                    '*************************************************************
                    'in this section you are populating the tree on the main form
                    '*************************************************************
                    '*************************************************************************************
                    'the lookup hierarchy object contains all the hierarchy information that you will need
                    '*************************************************************************************
                    For i = 0 To UBound(oHierLookup.Item)
                        ' A branch's caption is its Value(1); other items show "[FilterCode] /
                        ' Value(0) Value(1)". For example, FilterCode T01 with values SL and Sales
                        ' gives "[T01] / SL Sales".
                        Depth = oHierLookup.Item(i).Depth
                        If oHierLookup.Item(i).Category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.lk_item_branch Then
                            'OK Set the node caption out for a branch
                            NodeCaption = oHierLookup.Item(i).Value(1)
                        Else
                            'Ok Set the Node caption for any other type of node
                            NodeCaption = "[" & oHierLookup.Item(i).FilterCode & "] / " & oHierLookup.Item(i).Value(0) & " " & oHierLookup.Item(i).Value(1)
                        End If
                        'retrieve the table internal code
                        Query.TableCode = oHierLookup.Item(i).FilterCode

                        ' Only depth-0 items are added straight to the selected node. A deeper
                        ' item relies on oNodes holding its parent, so items must come in tree
                        ' order. Example: depths 0, 1, 2, 1 put the second depth-1 item under the
                        ' same root as the first.
                        If Depth = 0 Then
                            'use the OA to add a root node if the depth is zero
                            Dim RootNODETEMP As New TreeNode
                            Dim nodeCaptionProps As New clsNodeProperties
                            Dim dummyNode As New TreeNode
                            'add the node
                            With oHierLookup.Item(i)

                                ' The stored category is the hierarchy item category, not a tree
                                ' node category. CleanUpTree's test for Category 1 is made against
                                ' this value.
                                nodeCaptionProps.Category = .Category
                                'assign all the required properties which will be used to get the tables from the root node
                                nodeCaptionProps.TableUserCode = .Value(0)
                                nodeCaptionProps.TableInternalCode = .FilterCode
                                nodeCaptionProps.ProductCode = Query.ProductCode
                                nodeCaptionProps.CodePath = .FilterCode
                                nodeCaptionProps.ProductInfo = Query
                                ' Description keeps the plain text and Description2 the full
                                ' caption, so ChangeTreeCodePath can switch between them later
                                ' without asking the engine again.
                                nodeCaptionProps.Description = .Value(1)
                                nodeCaptionProps.Description2 = NodeCaption


                                If .Category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.lk_item_branch Then
                                    'need to specify the icon to use when representing a branch node which is just above a table
                                    RootNODETEMP.ImageIndex = LS_IMAGE_INDEX.img_branch_folder
                                    RootNODETEMP.SelectedImageIndex = LS_IMAGE_INDEX.img_branch_folder
                                Else
                                    'need to specify the icon to use when representing a normal root node
                                    RootNODETEMP.ImageIndex = LS_IMAGE_INDEX.img_folder
                                    RootNODETEMP.SelectedImageIndex = LS_IMAGE_INDEX.img_folder
                                End If
                                If HideCodePath = False Then
                                    'need to specify the text to show when representing a normal root node
                                    RootNODETEMP.Text = NodeCaption
                                Else
                                    'need to specify the text to show when representing a normal root node
                                    RootNODETEMP.Text = .Value(1)
                                End If

                            End With
                            RootNODETEMP.Tag = nodeCaptionProps
                            'Add dummy node
                            dummyNode.Text = "..."
                            RootNODETEMP.Nodes.AddRange(New TreeNode() {dummyNode})

                            'Add the root node to the treeview
                            trFentenoListSelectedItem.Nodes.AddRange(New TreeNode() {RootNODETEMP})
                            oNodes(Depth) = RootNODETEMP
                        Else
                            'if the depth doesn't equal zero i.e. its not a root node then find the next depth
                            'up by subtracting 1 from the depth and then add it at that point, then as soon
                            'as you get a depth down 1 from the one you just added, that you add a child node
                            'to that previousl "parent node" etc...

                            Dim RootNODETEMP As New TreeNode
                            Dim nodeCaptionProps As New clsNodeProperties
                            Dim dummyNode As New TreeNode

                            'add the node
                            With oHierLookup.Item(i)
                                nodeCaptionProps.Category = .Category
                                'assign all the required properties which will be used to get the tables from the root node
                                nodeCaptionProps.TableUserCode = .Value(0)
                                nodeCaptionProps.TableInternalCode = .FilterCode
                                nodeCaptionProps.CodePath = .FilterCode
                                nodeCaptionProps.ProductCode = Query.ProductCode
                                ' oFieldList is still Nothing at this point, because only the
                                ' fixed-list branch fills it, so nested hierarchy nodes carry no
                                ' mandatory fields.
                                nodeCaptionProps.MandatoryFields = oFieldList
                                nodeCaptionProps.ProductInfo = Query
                                nodeCaptionProps.Description = .Value(1)
                                nodeCaptionProps.Description2 = NodeCaption
                                If .Category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.lk_item_branch Then
                                    'need to specify the icon to use when representing a branch node which is just above a table
                                    RootNODETEMP.ImageIndex = LS_IMAGE_INDEX.img_branch_folder
                                    RootNODETEMP.SelectedImageIndex = LS_IMAGE_INDEX.img_branch_folder
                                Else
                                    'need to specify the icon to use when representing a normal folder
                                    RootNODETEMP.ImageIndex = LS_IMAGE_INDEX.img_folder
                                    RootNODETEMP.SelectedImageIndex = LS_IMAGE_INDEX.img_folder

                                End If
                                If HideCodePath = False Then
                                    'need to specify the text to show when representing a normal folder
                                    RootNODETEMP.Text = NodeCaption
                                Else
                                    'need to specify the text to show when representing a normal folder
                                    RootNODETEMP.Text = .Value(1)
                                End If
                            End With
                            RootNODETEMP.Tag = nodeCaptionProps


                            'Add dummy node
                            dummyNode.Text = "..."
                            RootNODETEMP.Nodes.AddRange(New TreeNode() {dummyNode})

                            'Add the root node to the treeview
                            oNodes(Depth - 1).Nodes.AddRange(New TreeNode() {RootNODETEMP})
                            oNodes(Depth) = RootNODETEMP
                        End If
                        Application.DoEvents()
                    Next

                ' A fixed list gives tables directly under the product. Each one becomes an
                ' nd_table node whose mandatory fields, read per table through
                ' MandatoryFiltersGet, are stored in MandatoryFields.
                Case LS_LOOKUP_CATEGORY.lk_category_fixed_list
                    oFixedLookup = oLookup.Details
                    For i = 0 To UBound(oFixedLookup.Item)
                        Dim RootNODETEMP As New TreeNode
                        Dim nodeCaptionProps As New clsNodeProperties
                        Dim dummyNode As New TreeNode

                        ' TableCode is set before MandatoryFiltersGet because that call reads the
                        ' table from Query. After the loop, Query.TableCode holds the last listed
                        ' table.
                        Query.TableCode = oFixedLookup.Item(i).FilterCode
                        oFeedBackList2 = oAgora.Fenteno.Query.MandatoryFiltersGet(Query, False, oFieldList)

                        NodeCaption = "[" & oFixedLookup.Item(i).FilterCode & "] / " & oFixedLookup.Item(i).Value(0) & " " & oFixedLookup.Item(i).Value(1)
                        'set the properties
                        nodeCaptionProps.Category = csEngineConstants.LS_DATALINK_TREE_NODE_CATEGORY.nd_table
                        nodeCaptionProps.TableUserCode = oFixedLookup.Item(i).Value(0)
                        nodeCaptionProps.TableInternalCode = oFixedLookup.Item(i).FilterCode
                        nodeCaptionProps.MandatoryFields = oFieldList
                        nodeCaptionProps.ProductInfo = Query
                        nodeCaptionProps.ProductCode = Query.ProductCode
                        nodeCaptionProps.Description = oFixedLookup.Item(i).Value(1)
                        nodeCaptionProps.Description2 = NodeCaption

                        'set the node image
                        RootNODETEMP.ImageIndex = LS_IMAGE_INDEX.img_folder
                        'set tbe node image (when selected)
                        RootNODETEMP.SelectedImageIndex = LS_IMAGE_INDEX.img_folder

                        'Set the root node Text
                        If HideCodePath = False Then
                            RootNODETEMP.Text = NodeCaption
                        Else
                            RootNODETEMP.Text = oFixedLookup.Item(i).Value(1)
                        End If
                        RootNODETEMP.Tag = nodeCaptionProps

                        dummyNode.Text = "..."
                        RootNODETEMP.Nodes.AddRange(New TreeNode() {dummyNode})
                        'Add the root node to the treeview
                        trFentenoListSelectedItem.Nodes.AddRange(New TreeNode() {RootNODETEMP})
                        ' The flat list has no depths; oNodes(0) only keeps the most recent node.
                        oNodes(0) = RootNODETEMP
                        oNodes(0).Tag = nodeCaptionProps
                        Application.DoEvents()
                    Next

            End Select

            ' Prunes children whose Category is 1 and whose only child is the "..." placeholder.
            CleanUpTree(trFentenoListSelectedItem)

            Application.UseWaitCursor = False
            Application.DoEvents()

        Catch ex As Exception
            oAgora.Debug.ShowError("GET TABLE LIST", ex.Message)
            GetTableListNEW = False
            Application.UseWaitCursor = False
            Application.DoEvents()
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Asks the engine for the product's superfields through the shared Query. Returns "" for none
    ''' or on error. When the first superfield has LookupCategory IS_DYNAMIC_HIERARCHY, returns the result of the
    ''' hierarchy window; otherwise returns the code path of the last superfield listed.
    ''' </summary>
    Private Function GetSuperfield() As String
        Dim oSuperFieldList As csDtoFieldList = Nothing
        Dim oFeedBackList As csDtoQueryFeedBackList
        Dim i As Integer
        Dim CodePath, SpPram1 As String
        Dim SpPram2, Message As String
        Try
            ' True asks for the product's superfields. GetFieldListNEW and the fixed-list loop
            ' pass False to the same call to get a table's mandatory fields. Both fill the field
            ' list through the argument.
            oFeedBackList = oAgora.Fenteno.Query.MandatoryFiltersGet(Query, True, oSuperFieldList)
            If Not oFeedBackList.Item Is Nothing Then
                For i = 0 To UBound(oFeedBackList.Item)
                    MsgBox(oFeedBackList.Item(i).UserMessage)
                Next
                GetSuperfield = ""
                Exit Function
            End If

            If oSuperFieldList Is Nothing OrElse oSuperFieldList.Item Is Nothing Then
                GetSuperfield = ""
                Exit Function
            End If

            ' The loop keeps only the last code path; the hierarchy test below looks at the first
            ' field only.
            For i = 0 To UBound(oSuperFieldList.Item)
                CodePath = oSuperFieldList.Item(i).CodePath
            Next

            If oSuperFieldList.Item(0).Attributes.LookupCategory = LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY Then
                GetSuperfield = SuperfieldsAsHierarchyList(oSuperFieldList)
            Else
                GetSuperfield = CodePath
            End If

        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            GetSuperfield = ""
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Lists the product's superfield values as children of the product node instead of tables.
    ''' Each value node has category nd_field_list, its code as Description, "code - description" as
    ''' Description2 and caption, its code path, and a "..." child. Returns "Y" when the list was
    ''' shown, and an empty result on engine messages, on a missing list or on an exception. Only
    ''' Query.ProductCode is sent, so Query must already hold the product.
    ''' </summary>
    Private Function GetSuperValuesList(ByVal trFentenoListSelectedItem As TreeNode) As String
        Dim i As Integer
        Dim oFeedBackList1, oFeedBackList2 As csDtoQueryFeedBackList
        Dim oFieldList As csDtoFieldList
        Dim oFeedBackList As csDtoQueryFeedBackList
        Dim oSuperFieldList As csDtoQuerySuperFieldValueList = Nothing
        oFieldList = Nothing
        oFeedBackList1 = Nothing
        oFeedBackList2 = Nothing
        Dim oLookup As New csDtoLookup

        Dim Setting As New clsNodeProperties
        Dim ParentNODE, RootNODE As New TreeNode

        Try
            oFeedBackList1 = oAgora.Fenteno.Query.SuperFieldValuesGet(Query.ProductCode, oSuperFieldList)

            If Not oFeedBackList1.Item Is Nothing Then
                For i = 0 To UBound(oFeedBackList1.Item)
                    MsgBox(oFeedBackList1.Item(i).UserMessage)
                Next
                GetSuperValuesList = ""
                Exit Function
            End If

            If oSuperFieldList Is Nothing Then
                GetSuperValuesList = ""
                Exit Function
            Else
                ' Existing children are removed only after values came back.
                trFentenoListSelectedItem.Nodes.Clear()

                For i = 0 To UBound(oSuperFieldList.Item)
                    'Add root node
                    ParentNODE = New TreeNode
                    Setting = New clsNodeProperties
                    RootNODE = New TreeNode

                    Setting.Category = LS_DATALINK_TREE_NODE_CATEGORY.nd_field_list
                    Setting.ProductCode = Query.ProductCode
                    Setting.Description = oSuperFieldList.Item(i).Code
                    Setting.Description2 = oSuperFieldList.Item(i).Code & " - " & oSuperFieldList.Item(i).Description
                    Setting.CodePath = oSuperFieldList.Item(i).CodePath
                    ParentNODE.ImageIndex = LS_IMAGE_INDEX.img_superfield_value
                    ParentNODE.SelectedImageIndex = LS_IMAGE_INDEX.img_superfield_value
                    ParentNODE.Tag = Setting
                    ParentNODE.Text = oSuperFieldList.Item(i).Code & " - " & oSuperFieldList.Item(i).Description
                    RootNODE.Text = "..."
                    ParentNODE.Nodes.AddRange(New TreeNode() {RootNODE})
                    trFentenoListSelectedItem.Nodes.AddRange(New TreeNode() {ParentNODE})
                    Application.DoEvents()
                Next
            End If
            GetSuperValuesList = "Y"

            CleanUpTree(trFentenoListSelectedItem)

            Application.DoEvents()
            Application.UseWaitCursor = False

        Catch ex As Exception
            Microsoft.VisualBasic.MsgBox(ex.Message)
            GetSuperValuesList = ""
        End Try
    End Function

    ''' <summary>
    ''' Makes the same choice as GetSuperfield, but asks MandatoryFiltersGet (False) for the table's
    ''' mandatory filters instead of superfields. It returns "" on messages, when there are none, or
    ''' on error; the hierarchy window's result when the first field is a dynamic hierarchy; and
    ''' otherwise the last field's code path.
    ''' </summary>
    Private Function GetTableModSuperFields() As String
        Dim oFieldList As csDtoFieldList = Nothing
        Dim oFeedBackList As csDtoQueryFeedBackList
        Dim i As Integer
        Dim CodePath As String
        Dim SpPram1, SpPram2, Message As String
        Try
            oFeedBackList = oAgora.Fenteno.Query.MandatoryFiltersGet(Query, False, oFieldList)
            If Not oFeedBackList.Item Is Nothing Then
                For i = 0 To UBound(oFeedBackList.Item)
                    MsgBox(oFeedBackList.Item(i).UserMessage)
                Next
                Return ""
            End If


            If oFieldList Is Nothing Or oFieldList.Item Is Nothing Then
                Return ""
            End If

            For i = 0 To UBound(oFieldList.Item)
                CodePath = oFieldList.Item(i).CodePath
            Next
            If oFieldList.Item(0).Attributes.LookupCategory = LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY Then
                Return SuperfieldsAsHierarchyList(oFieldList)
            Else
                Return CodePath
            End If
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Shows the product's superfield values in a new lookup window's list view, with Code and
    ''' Description columns, and returns the window's SuperfieldCode when it closes with OK. Engine
    ''' messages, a missing list, a cancel or an exception return "", and on the early returns the
    ''' window is never shown.
    ''' </summary>
    Private Function GetTableModSuperValuesList() As String
        Dim i As Integer
        Dim oFeedBackList As csDtoQueryFeedBackList
        Dim oSuperFieldList As csDtoQuerySuperFieldValueList = Nothing
        oFeedBackList = Nothing
        Dim oLookup As New csDtoLookup
        Dim itm As Object
        Try
            LookupForm = New frmLookupWindow(Me)
            pLookupWindow.lvLookup.Visible = True

            pLookupWindow.lvLookup.Clear()
            'Change View to Detail
            pLookupWindow.lvLookup.View = View.Details

            pLookupWindow.tvSuperfields.Visible = False
            oFeedBackList = oAgora.Fenteno.Query.SuperFieldValuesGet(Query.ProductCode, oSuperFieldList)

            If Not oFeedBackList.Item Is Nothing Then
                For i = 0 To UBound(oFeedBackList.Item)
                    MsgBox(oFeedBackList.Item(i).UserMessage)
                Next
                Return ""
            End If
            'Add 2 Column headers
            pLookupWindow.lvLookup.Columns.Add("Code", 100, HorizontalAlignment.Left)
            pLookupWindow.lvLookup.Columns.Add("Description", 380, HorizontalAlignment.Left)

            If oSuperFieldList Is Nothing Then
                Return ""
            End If

            For i = 0 To UBound(oSuperFieldList.Item)
                'Add row to cntrl
                itm = pLookupWindow.lvLookup.Items.Add(oSuperFieldList.Item(i).Code)
                itm.SubItems.Add(oSuperFieldList.Item(i).Description)
            Next

            Application.DoEvents()
            Application.UseWaitCursor = False
            pLookupWindow.ShowDialog()
            If pLookupWindow.DialogResult = Windows.Forms.DialogResult.OK Then
                GetTableModSuperValuesList = pLookupWindow.SuperfieldCode
            Else
                GetTableModSuperValuesList = ""
            End If
        Catch ex As Exception
            Microsoft.VisualBasic.MsgBox(ex.Message)
            GetTableModSuperValuesList = ""
        End Try
    End Function

    ''' <summary>
    ''' Loads the tables, branches and fields under a tree node. When the node's Category is 0 and
    ''' its table has mandatory fields, it builds QueryTmp with the node's table and the first
    ''' filter of the shared Query. It then asks for each table-modifier or parameter-filter value
    ''' through the engine's lookup dialog. Finally it fetches the tree for the node and passes it
    ''' to DisplayTreeDetailsOnTreeViewNEW. The node's old children are cleared first, even when the
    ''' load fails later.
    ''' </summary>
    Public Sub GetFieldListNEW(ByVal trSelection As TreeNode)
        Dim oFeedBackList1, oFeedBackList2 As csDtoQueryFeedBackList
        Dim oFieldList As csDtoFieldList = Nothing
        Dim oTreeList As csDtoTreeList = Nothing
        Dim sCodePath As String = Nothing
        Dim FilterCodePath As String = Nothing
        Dim Setting As New clsNodeProperties
        Dim i As Integer
        Dim lookupDialog As New Agora.CommonUI.GeneralLookup(oAgora)
        Dim oLookup As New csDtoLookup
        Dim TableModFound As Boolean = False

        QueryTmp = Nothing
        trSelection.Nodes.Clear()

        Setting = trSelection.Tag
        Try
            ' Reads the mandatory fields for the table currently in Query.TableCode, which depends
            ' on the last call that set it, not on trSelection. The list also goes to the display
            ' step, where those fields are drawn bold.
            oFeedBackList2 = oAgora.Fenteno.Query.MandatoryFiltersGet(Query, False, oFieldList)
            If Setting.Category = 0 Then 'Table Node
                If Not oFieldList Is Nothing Then
                    If Not oFieldList.Item Is Nothing Then
                        QueryTmp = New csDtoQueryItem(pQueryMode, Setting.ProductCode, Setting.TableInternalCode)
                        If pQuery Is Nothing Then Exit Sub
                        If Not (pQuery.FilterList Is Nothing) Then
                            If Not (pQuery.FilterList.Item Is Nothing) Then
                                ' Only the first filter of the shared Query is carried over, for
                                ' example a superfield filter added by GetTableListNEW.
                                QueryTmp.FilterList.Add(pQuery.FilterList.Item(0).CodePath, pQuery.FilterList.Item(0).Value(0))
                            End If
                        End If
                        For i = 0 To UBound(oFieldList.Item)
                            If oFieldList.Item(i).Category = LS_FIELD_CATEGORY.ft_mandatory_table_modifier Or oFieldList.Item(i).Category = LS_FIELD_CATEGORY.ft_mandatory_parameter_filter Then
                                System.Windows.Forms.Application.UseWaitCursor = False
                                System.Windows.Forms.Application.DoEvents()
                                ' A cancelled lookup adds no filter for that field and the load
                                ' goes on without it. The chosen value is oLookup.Value(0) when no
                                ' selection list came back, and otherwise the first selection's
                                ' Value(1). Setting keeps only the last field and value chosen.
                                If lookupDialog.Show(pQuery, oFieldList.Item(i).CodePath, oLookup) = True Then
                                    Setting.TableModCodePath = oFieldList.Item(i).CodePath
                                    If oLookup.SelectionList.Item Is Nothing Then
                                        Setting.TableModValue = oLookup.Value(0)
                                    Else
                                        Setting.TableModValue = oLookup.SelectionList.Item(0).Value(1)
                                    End If
                                    QueryTmp.FilterList.Add(Setting.TableModCodePath, Setting.TableModValue)
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            'Get list of fields for this table
            If QueryTmp Is Nothing Then
                ' Nodes with category nd_table or 0 load the whole table tree; other nodes load
                ' only the branch under their CodePath. Without QueryTmp, the shared Query is used
                ' as it stands.
                If Setting.Category = LS_DATALINK_TREE_NODE_CATEGORY.nd_table Or _
                   Setting.Category = 0 Then
                    oFeedBackList1 = oAgora.Fenteno.Tree.ListGet(Query, oTreeList)
                Else
                    oFeedBackList1 = oAgora.Fenteno.Tree.ListBranchGet(Query, Setting.CodePath, oTreeList)
                End If
            Else
                If Setting.Category = LS_DATALINK_TREE_NODE_CATEGORY.nd_table Or _
                   Setting.Category = 0 Then
                    oFeedBackList1 = oAgora.Fenteno.Tree.ListGet(QueryTmp, oTreeList)
                Else
                    oFeedBackList1 = oAgora.Fenteno.Tree.ListBranchGet(QueryTmp, Setting.CodePath, oTreeList)
                End If
            End If


            ' Any feedback message stops the load after the messages are shown. The node then has
            ' no children, since they were cleared at the start.
            If Not oFeedBackList1.Item Is Nothing Then
                For i = 0 To UBound(oFeedBackList1.Item)
                    Microsoft.VisualBasic.MsgBox(oFeedBackList1.Item(i).UserMessage)
                    If oFeedBackList1.Item(i).Category = LS_DATALINK_USER_MESSAGE_CATEGORY.um_structure_version_mismatch _
                        Or oFeedBackList1.Item(i).Category = LS_DATALINK_USER_MESSAGE_CATEGORY.um_user_validate Then
                        Exit Sub
                    End If
                Next
                Exit Sub
            End If

            DisplayTreeDetailsOnTreeViewNEW(oTreeList, trSelection, oFieldList)

            trSelection = Nothing
            oTreeList = Nothing
            oFeedBackList1 = Nothing
            Setting = Nothing
            oFeedBackList2 = Nothing
            oFieldList = Nothing
            ' Cleared so the next call starts without modifier filters.
            QueryTmp = Nothing
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Turns the flat TreeList from the engine into child nodes of BranchNode, reading BranchNode's
    ''' own clsNodeProperties for code paths and table codes. Items go straight under BranchNode
    ''' until an nd_mandatory_path item starts a group node. Later tables, branches and fields then
    ''' go under that group until an nd_copy_path item ends it. Tables and branches get a ".."
    ''' child; fields get an icon by data type, a colour, and bold text when listed in MandTreeList.
    ''' </summary>
    Private Sub DisplayTreeDetailsOnTreeViewNEW(ByRef TreeList As csDtoTreeList, ByRef BranchNode As TreeNode, _
                                                ByVal MandTreeList As csDtoFieldList)
        'Add tables and fields to the fenteno node
        Dim iCount As Integer
        Dim BCount As Int16
        Dim CodePath, UserCode As String
        Dim ParentNODE, RootNODE As New TreeNode
        Dim oNodes(9) As TreeNode
        Dim RootNodeChild As New TreeNode
        Dim y As Integer
        Dim MandCount As Int16 = 0
        Dim MandFound As Boolean = False
        Dim NodeMandPath As TreeNode = Nothing
        Dim NodeTextTable As TreeNode
        Dim NodeText As String

        Try
            If TreeList.Item Is Nothing Then
                Exit Sub
            End If

            For iCount = 0 To UBound(TreeList.Item)
                With TreeList.Item(iCount)
                    Select Case .Category

                        Case LS_DATALINK_TREE_NODE_CATEGORY.nd_table

                            'Add root node

                            ParentNODE = New TreeNode
                            RootNODE = New TreeNode
                            Dim setting1, setting2 As New clsNodeProperties
                            ' BranchNode.Tag must be a clsNodeProperties; its CodePath decides
                            ' whether the item's path is used as is or rebuilt under the branch.
                            setting1 = BranchNode.Tag

                            ' When the item's path does not contain the branch path, the new path
                            ' is the branch path plus "/" and the table code. Example: branch
                            ' "/SL" with item path "/ST/X" and table code ST gives "/SL/ST", while
                            ' item path "/SL/ST" is kept as is.
                            If InStr(1, .CodePath, setting1.CodePath) = 0 Then
                                If HideCodePath = False Then
                                    ParentNODE.Text = .Table.Code & " / " & .Description

                                Else
                                    ParentNODE.Text = .Description
                                End If
                                setting2.Description2 = .Table.Code & " / " & .Description
                                setting2.CodePath = setting1.CodePath & "/" & .Table.Code
                            Else
                                If HideCodePath = False Then
                                    ParentNODE.Text = .Table.Code & " / " & .Description
                                Else
                                    ParentNODE.Text = .Description
                                End If
                                setting2.Description2 = .Table.Code & " / " & .Description
                                setting2.CodePath = .CodePath
                            End If
                            ' A table node takes the table codes of the node it is loaded under,
                            ' while a branch node below takes its item's own Table codes.
                            setting2.TableInternalCode = setting1.TableInternalCode
                            setting2.TableUserCode = setting1.TableUserCode
                            setting2.Category = LS_DATALINK_TREE_NODE_CATEGORY.nd_table
                            setting2.ProductCode = Query.ProductCode
                            setting2.ProductInfo = Query
                            setting2.Description = .Description
                            ParentNODE.Tag = setting2
                            ParentNODE.ImageIndex = LS_IMAGE_INDEX.img_table
                            ParentNODE.SelectedImageIndex = LS_IMAGE_INDEX.img_table
                            ' Table and branch nodes get a two-dot ".." child, unlike the "..." of
                            ' product and lookup nodes, so RemoveDummyNEW does not match them.
                            RootNODE.Text = ".."
                            ParentNODE.Nodes.AddRange(New TreeNode() {RootNODE})

                            'Add child node
                            If MandFound = True Then
                                NodeMandPath.Nodes.AddRange(New TreeNode() {ParentNODE})
                            Else
                                BranchNode.Nodes.Add(ParentNODE)
                            End If

                        Case LS_DATALINK_TREE_NODE_CATEGORY.nd_branch

                            'Add root node
                            ParentNODE = New TreeNode
                            RootNODE = New TreeNode
                            Dim setting1, setting2 As New clsNodeProperties
                            setting1 = BranchNode.Tag

                            If InStr(1, .CodePath, setting1.CodePath) = 0 Then
                                If HideCodePath = False Then
                                    ParentNODE.Text = "[" & .CodePath & "] " & .Description
                                Else
                                    ParentNODE.Text = .Description
                                End If
                                setting2.CodePath = setting1.CodePath & "/" & .Table.Code
                                setting2.Description2 = "[" & .CodePath & "] " & .Description
                            Else
                                If HideCodePath = False Then
                                    ParentNODE.Text = "[" & .CodePath & "] " & .Description
                                Else
                                    ParentNODE.Text = .Description
                                End If
                                setting2.Description2 = "[" & .CodePath & "] " & .Description
                                setting2.CodePath = .CodePath
                            End If
                            setting2.TableInternalCode = .Table.Code
                            setting2.TableUserCode = .Table.UserCode
                            setting2.Category = LS_DATALINK_TREE_NODE_CATEGORY.nd_branch
                            setting2.ProductCode = Query.ProductCode
                            setting2.ProductInfo = Query
                            setting2.Description = .Description
                            ParentNODE.Tag = setting2
                            ParentNODE.ImageIndex = LS_IMAGE_INDEX.img_branch_folder
                            ParentNODE.SelectedImageIndex = LS_IMAGE_INDEX.img_branch_folder
                            RootNODE.Text = ".."
                            ParentNODE.Nodes.AddRange(New TreeNode() {RootNODE})

                            'Add child node
                            If MandFound = True Then
                                NodeMandPath.Nodes.AddRange(New TreeNode() {ParentNODE})
                            Else
                                BranchNode.Nodes.Add(ParentNODE)
                            End If

                        ' Starts a group node tagged with Category 80 and the item's table codes
                        ' and path. Every later table, branch or field goes under it until
                        ' nd_copy_path. A further mandatory-path item starts a new group, and
                        ' MandCount counts them.
                        Case LS_DATALINK_TREE_NODE_CATEGORY.nd_mandatory_path
                            'Add root node
                            NodeMandPath = New TreeNode
                            Dim setting As New clsNodeProperties
                            RootNODE = New TreeNode
                            MandCount += 1
                            NodeMandPath.Text = .Description
                            setting.TableInternalCode = .Table.Code
                            setting.TableUserCode = .Table.UserCode
                            setting.CodePath = .CodePath
                            setting.Category = 80
                            setting.ProductCode = Query.ProductCode
                            NodeMandPath.ImageIndex = LS_IMAGE_INDEX.img_branch_folder
                            NodeMandPath.SelectedImageIndex = LS_IMAGE_INDEX.img_branch_folder
                            NodeMandPath.Tag = setting
                            MandFound = True
                            BranchNode.Nodes.Add(NodeMandPath)


                        Case LS_DATALINK_TREE_NODE_CATEGORY.nd_copy_path
                            ' Ends the current group, so later items go back under BranchNode. The
                            ' copy-path item itself adds no node.
                            MandFound = False

                        ' Any other category is a field or a superfield value. Its caption, path
                        ' and table codes are set only when its CodePath differs from the
                        ' branch's.
                        Case Else

                            'Add child node
                            NodeTextTable = New TreeNode
                            Dim setting1, setting2 As New clsNodeProperties
                            setting1 = BranchNode.Tag

                            If setting1.CodePath <> .CodePath Then
                                ' Under a branch, the field keeps its own path with a leading "/"
                                ' and the branch's table codes. Under anything else, the path is
                                ' the branch path plus the last segment of the item path. Example:
                                ' branch path "/SL/ST" with item path "ST/AMT" gives "/SL/ST/AMT".
                                If setting1.Category = LS_DATALINK_TREE_NODE_CATEGORY.nd_branch Then
                                    If HideCodePath = False Then
                                        NodeTextTable.Text = .CodePath & " " & .Description
                                    Else
                                        NodeTextTable.Text = .Description
                                    End If
                                    setting2.CodePath = .CodePath
                                    If Left(setting2.CodePath, 1) <> "/" Then
                                        setting2.CodePath = "/" & setting2.CodePath
                                    End If
                                    setting2.TableInternalCode = setting1.TableInternalCode
                                    setting2.TableUserCode = setting1.TableUserCode
                                    setting2.Description2 = "[" & .CodePath & "] " & .Description
                                Else
                                    If HideCodePath = False Then
                                        NodeTextTable.Text = "[" & .CodePath & "]    " & .Description
                                    Else
                                        NodeTextTable.Text = .Description
                                    End If
                                    ' When the branch has no CodePath, the item's table code
                                    ' starts the path instead. For example, table ST with item
                                    ' path "X/AMT" gives "ST/AMT", which the next step turns into
                                    ' "/ST/AMT".
                                    setting2.CodePath = IIf(setting1.CodePath Is Nothing, .Table.Code, _
                                                        setting1.CodePath) & Mid(.CodePath, InStrRev(.CodePath, "/"), Len(.CodePath))
                                    If Left(setting2.CodePath, 1) <> "/" Then
                                        setting2.CodePath = "/" & setting2.CodePath
                                    End If
                                    setting2.TableInternalCode = .Table.Code
                                    setting2.TableUserCode = .Table.UserCode
                                    setting2.Description2 = "[" & .CodePath & "]    " & .Description
                                End If
                            End If

                            ' Superfield values get Category 50 and their own icon. Other fields
                            ' get Category 20 and an icon picked by DataType, with image 15 for
                            ' any type not listed.
                            If .Category = LS_DATALINK_TREE_NODE_CATEGORY.nd_superfield_value Then
                                NodeTextTable.ImageIndex = LS_IMAGE_INDEX.img_superfield_value
                                NodeTextTable.SelectedImageIndex = LS_IMAGE_INDEX.img_superfield_value
                                setting2.Category = 50
                            Else
                                Select Case .DataType
                                    Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_CUR
                                        NodeTextTable.ImageIndex = 14
                                        NodeTextTable.SelectedImageIndex = 14

                                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER, LS_ALCHEMY_FIELD_VARTYPE.IS_LONG, LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE, LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
                                        NodeTextTable.ImageIndex = 16
                                        NodeTextTable.SelectedImageIndex = 16

                                    Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_DATE, LS_ALCHEMY_FIELD_VARTYPE.LS_VT_DATE_TIME, LS_ALCHEMY_FIELD_VARTYPE.LS_VT_TIME_STAMP
                                        NodeTextTable.ImageIndex = 17
                                        NodeTextTable.SelectedImageIndex = 17

                                    Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                                        NodeTextTable.ImageIndex = 18
                                        NodeTextTable.SelectedImageIndex = 18

                                    Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_BATCHNO
                                        NodeTextTable.ImageIndex = 20
                                        NodeTextTable.SelectedImageIndex = 20

                                    Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_TIME, LS_ALCHEMY_FIELD_VARTYPE.LS_VT_TIME_SEC
                                        NodeTextTable.ImageIndex = 19
                                        NodeTextTable.SelectedImageIndex = 19

                                    Case Else
                                        NodeTextTable.ImageIndex = 15
                                        NodeTextTable.SelectedImageIndex = 15
                                End Select

                                setting2.Category = 20
                            End If
                            ' Fields whose code path appears in MandTreeList are drawn bold.
                            ' A MandTreeList of Nothing leaves every field plain.
                            If MandTreeList IsNot Nothing AndAlso MandTreeList.Item IsNot Nothing Then
                                For y = 0 To UBound(MandTreeList.Item)
                                    If MandTreeList.Item(y).CodePath = .CodePath Then
                                        NodeTextTable.NodeFont = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
                                        NodeTextTable.NodeFont = New System.Drawing.Font(NodeTextTable.NodeFont, System.Drawing.FontStyle.Bold)
                                    End If
                                Next
                            End If
                            setting2.ProductCode = Query.ProductCode
                            setting2.ProductInfo = Query
                            setting2.Description = .Description
                            NodeTextTable.Tag = setting2

                            ' Colour order: a currency field is first set red, then the first true
                            ' case of measure (red), special (blue) or superfield value (green)
                            ' overrides it. A special currency field therefore ends blue.
                            If .DataType = LS_ALCHEMY_FIELD_VARTYPE.LS_VT_CUR Then _
                                NodeTextTable.ForeColor = Drawing.Color.Red
                            Select Case True
                                Case .IsMeasure
                                    NodeTextTable.ForeColor = Drawing.Color.Red
                                Case .IsSpecial
                                    NodeTextTable.ForeColor = Drawing.Color.Blue
                                Case .Category = LS_DATALINK_TREE_NODE_CATEGORY.nd_superfield_value

                                    NodeTextTable.ForeColor = Drawing.Color.Green
                            End Select

                            If MandFound = True Then
                                NodeMandPath.Nodes.AddRange(New TreeNode() {NodeTextTable})
                            Else
                                BranchNode.Nodes.Add(NodeTextTable)
                            End If
                    End Select
                End With
            Next
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the SQL from the editor found in frmSql and shows the result. The editor's selected
    ''' text is run when there is one, otherwise its whole text. It may ask for @ parameters, makes
    ''' sure SET DEBUG ON is sent, raises BeforeSQLExecute, calls Query.ExecuteSQL, writes timings
    ''' to the status strip and hands rows to DisplaySQLResults. The main controls are disabled
    ''' while it runs and re-enabled on every exit after that point.
    ''' </summary>
    Public Sub RunSql(ByVal frmSql As Control.ControlCollection)
        Dim i As Integer
        Dim x As Object
        Dim rs As csDtoRecordSet = Nothing
        Dim itm As Control
        Dim sqlstr As String = ""
        Dim editorControls As Object = Nothing
        Dim SpreadObj As FarPoint.Win.Spread.FpSpread = Nothing
        Dim StatusBarObj As Object = Nothing
        Dim SQLHere As Boolean = False
        Dim StartTime As Double
        StartTime = Microsoft.VisualBasic.DateAndTime.Timer
        Dim batch As Boolean
        Dim statement As String
        Dim qualifier As String
        Dim eof As Integer
        Dim qualifier_end As Integer
        Dim AddSetDebugOn As Boolean
        ' Controls are matched by TypeName, so only a StatusStrip and a SplitContainer are used.
        ' The first control of Panel1 must be the editor and the first of Panel2 the spreadsheet.
        ' A control that fails here is skipped by the empty Catch.
        For Each itm In frmSql
            Try
                Select Case LCase(TypeName(itm))
                    Case "statusstrip"
                        StatusBarObj = itm
                    Case "splitcontainer"
                        x = itm
                        editorControls = x.Panel1.Controls
                        If editorControls.item(0).SelectedText = "" Then
                            sqlstr = editorControls.item(0).Text
                        Else
                            sqlstr = editorControls.item(0).SelectedText
                        End If
                        SpreadObj = x.Panel2.Controls.item(0)
                    Case Else

                End Select
            Catch

            End Try
        Next

        ' With nothing to run, it leaves before any control is disabled or any status text
        ' changes.
        If sqlstr = "" Then
            Exit Sub
        End If
        Dim aryParamList()() As String
        Dim Strr As String
        ' Parameter names found now are merged into ParamCollection, which keeps earlier names and
        ' their entered values between runs. Only names not yet present are added, and the list is
        ' sorted again, longest first. The dialog gets the whole collection, so names from earlier
        ' runs appear too.
        If ShowParameters Then
            If InStr(1, sqlstr, "@") <> 0 Then
                Strr = ""
                Dim ParamCollectionFound As Boolean
                Dim Switch As Boolean
                Dim frmparams As frmParams
                Dim f As Integer
                System.Windows.Forms.Application.UseWaitCursor = False
                System.Windows.Forms.Application.DoEvents()
                If ParamCollection Is Nothing Then
                    ParamCollection = GetParmList(sqlstr)
                Else
                    ParamCollectionFound = False
                    ' Add a new Sql to the existing list
                    aryParamList = GetParmList(sqlstr)
                    If aryParamList Is Nothing = False Then
                        For z As Integer = 0 To UBound(aryParamList)
                            For j As Integer = 0 To UBound(ParamCollection)
                                If aryParamList(z)(0) = ParamCollection(j)(0) Then
                                    ParamCollectionFound = True
                                    Exit For
                                End If
                            Next
                            ' Sql paramater is not in the collection and needs to be added
                            If ParamCollectionFound = False Then
                                ReDim Preserve ParamCollection(UBound(ParamCollection) + 1)
                                ParamCollection(UBound(ParamCollection)) = aryParamList(z)
                            End If
                            ParamCollectionFound = False
                        Next

                        ' Sort so longest param comes first
                        Switch = True
                        ' Longest first matters because Replace works on plain text. With @Date
                        ' and @DateTo, replacing @Date first would turn @DateTo into the date
                        ' value followed by To.
                        Do While Switch = True
                            Switch = False
                            For f = 0 To UBound(ParamCollection)
                                If f + 1 <= UBound(ParamCollection) Then
                                    If ParamCollection(f)(0).Length < ParamCollection(f + 1)(0).Length Then
                                        Dim arr() As String
                                        arr = ParamCollection(f)
                                        ParamCollection(f) = ParamCollection(f + 1)
                                        ParamCollection(f + 1) = arr
                                        Switch = True
                                    End If
                                End If
                            Next
                        Loop
                    End If
                End If
                If ParamCollection Is Nothing = False Then
                    ' Display the parameter dialog
                    frmparams = New frmParams(ParamCollection, Me)
                    frmparams.ShowDialog()
                    If frmparams.DialogResult = DialogResult.Cancel Then
                        Exit Sub
                    Else
                        ' Replace sql varaibles with the entered parameters
                        For i = 0 To UBound(ParamCollection)
                            ' Only names found in this SQL are replaced; the other entries stay in
                            ' the collection. Each value has its quotes doubled by QuoteProtect
                            ' and is wrapped in single quotes, so @Cust with the value O'Neil
                            ' becomes 'O''Neil'.
                            If InStr(1, sqlstr, ParamCollection(i)(0), CompareMethod.Binary) Then
                                sqlstr = sqlstr.Replace(ParamCollection(i)(0), "'" & QuoteProtect(ParamCollection(i)(1)) & "'")
                            End If
                        Next
                    End If
                End If
            End If
        End If

        System.Windows.Forms.Application.UseWaitCursor = True
        System.Windows.Forms.Application.DoEvents()

        Call DisableMainControls()

        ' The status strip must have been found. Item 0 holds the state, 1 the query time, 2 the
        ' display time and 3 the row count.
        StatusBarObj.items(0).text = oAgora.Culture.TransMes("@EXECUTE_SQL")

        StatusBarObj.items(1).text = ""
        StatusBarObj.items(2).text = ""

        Dim sql As String = Trim(sqlstr)

        ' A text of blanks only is empty after Trim and is refused here. Because the controls are
        ' already disabled at this point, they are re-enabled before leaving.
        If sql = "" Then
            Microsoft.VisualBasic.MsgBox(oAgora.Culture.TransMes("@SQL_INVALID"), _
                MsgBoxStyle.Exclamation, "Datalink SQL")
            StatusBarObj.items(0).text = oAgora.Culture.TransMes("@READY")
            StatusBarObj.items(1).text = ""
            StatusBarObj.items(2).text = ""
            EnableMainControls()
            Exit Sub
        End If

        ' The statement sent always ends up containing SET DEBUG ON. AddSetDebugOn is True when
        ' the user's text already held it, in any case, and then the debug window opens even when
        ' ShowDebugWindow is off.
        If InStr(1, UCase(sql), "SET DEBUG ON") = 0 Then
            sql = sql + vbCrLf + "SET DEBUG ON"
            AddSetDebugOn = False
        Else
            AddSetDebugOn = True
        End If

        Try
            'CLOSE PAGER CONTROLS ON SQL SCREEN
            UserCtrlSQLEditor.PageCloseHandle()
            Dim feedback As String = ""
            Dim s As String = ""
            Dim Beginwork As Double
            Beginwork = Microsoft.VisualBasic.DateAndTime.Timer
            System.Windows.Forms.Application.UseWaitCursor = True
            System.Windows.Forms.Application.DoEvents()

            ' Handlers run after the controls are disabled and before the engine is called.
            RaiseEvent BeforeSQLExecute(Me, New System.EventArgs)


            Dim oFeedBackList As csDtoQueryFeedBackList


            oFeedBackList = oAgora.Fenteno.Query.ExecuteSQL(sql, rs)

            ' Engine messages end the run: each is shown, the controls are re-enabled, the status
            ' is reset, and nothing is displayed.
            If Not oFeedBackList.Item Is Nothing Then
                For n As Short = 0 To UBound(oFeedBackList.Item)
                    Microsoft.VisualBasic.MsgBox(oFeedBackList.Item(n).UserMessage, , "Datalink SQL")
                Next
                System.Windows.Forms.Application.UseWaitCursor = False
                Call EnableMainControls()
                StatusBarObj.items(0).text = oAgora.Culture.TransMes("@READY")
                StatusBarObj.items(1).text = ""
                StatusBarObj.items(2).text = ""
                System.Windows.Forms.Application.DoEvents()
                Exit Sub
            End If

            ' When debug data is present but not Active, no query time is written at all.
            If rs.Debug Is Nothing = False Then
                If rs.Debug.Active = True Then
                    If ShowDebugWindow = True Or AddSetDebugOn = True Then
                        RaiseEvent SQLDebug(Me, New System.EventArgs, rs.Debug.SqlStatement)
                        oAgora.Debug.ShowInfo("Query Time=" & rs.Debug.QueryTimeSec, rs.Debug.SqlStatement)
                    End If
                    Dim servertime As Double = rs.Debug.QueryTimeSec
                    Dim localtime As Double = Microsoft.VisualBasic.DateAndTime.Timer - Beginwork
                    ' The shown time is the local time since Beginwork, which already covers the
                    ' server time. For example, 0.40 s measured locally shows as "0.4000 secs".
                    StatusBarObj.items(1).text = oAgora.Culture.TransMes("@QUERY") & ": " & Microsoft.VisualBasic.Format(localtime, "0.0000") & " secs"
                    System.Windows.Forms.Application.DoEvents()

                End If
            Else
                StatusBarObj.items(1).text = oAgora.Culture.TransMes("@QUERY") & ": " & Microsoft.VisualBasic.Format(Microsoft.VisualBasic.DateAndTime.Timer - Beginwork, "0.0000") & " secs"
                System.Windows.Forms.Application.DoEvents()
            End If

            ' A record set with no rows shows a message and clears all four status items. With
            ' rows, DisplaySQLResults fills the grid and writes display time and row count.
            If Not rs.Item Is Nothing Then
                Call DisplaySQLResults(rs, SpreadObj, StatusBarObj)
            Else
                Microsoft.VisualBasic.MsgBox(oAgora.Culture.TransMes("@BGT_ERR2"), MsgBoxStyle.Information, "Datalink SQL")
                StatusBarObj.items(0).text = oAgora.Culture.TransMes("@READY")
                StatusBarObj.items(1).text = ""
                StatusBarObj.items(2).text = ""
                StatusBarObj.items(3).text = ""
            End If
            EnableMainControls()
            System.Windows.Forms.Application.UseWaitCursor = False
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            EnableMainControls()
            System.Windows.Forms.Application.UseWaitCursor = False
            System.Windows.Forms.Application.DoEvents()
        End Try

        ' Reached on every path that did not exit early, including after an exception.
        StatusBarObj.items(0).text = oAgora.Culture.TransMes("@READY")
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, for example O'Neil
    ''' becomes O''Neil. Text without a quote is returned unchanged.
    ''' </summary>
    Private Function QuoteProtect(ByRef SQLtext As String) As String
        If InStr(1, SQLtext, "'") = 0 Then
            Return SQLtext
        End If

        Dim i As Integer
        Dim str2 As String = ""
        Dim LenText As Integer = Len(SQLtext)
        If LenText = 0 Then
            Return ""
        End If

        For i = 1 To LenText
            Dim str As String = Mid(SQLtext, i, 1)
            If str = "'" Then
                str2 = str2 & "''"
            Else
                str2 = str2 & str
            End If
        Next
        Return str2
    End Function

    Public Function GetParmList(ByVal Sqlcmd As String) As String()()
        Try
            If InStr(Sqlcmd, "@") = 0 Then
                Return Nothing
            End If

            Dim ctr As Integer
            Dim LastParamIndex As Integer = -1
            Dim Param()() As String
            Dim strStart, strEnd As Integer
            Dim Updated As Boolean
            Dim ParamName As String = ""
            Dim IsQuoteProtected As Boolean = False
            Dim x As Integer
            Dim arr() As String

            'Removing the comments
            Do
                strStart = InStr(Sqlcmd, "/*")
                If strStart = 0 Then
                    Exit Do
                End If
                strEnd = InStr(strStart, Sqlcmd, "*/")
                If strEnd = 0 Then
                    Exit Do
                End If

                Sqlcmd = Replace(Sqlcmd, Mid(Sqlcmd, strStart, strEnd - strStart + 2), "")
                ctr = ctr + 1
            Loop While ctr <= 1000

            'Adding a carriage return to the end of the text to search
            Sqlcmd = Sqlcmd + vbLf

            'Search the script for an @ character
            'Check if it is a word which starts with the @ character
            'Store the word in the param tables if its a new word
            ctr = 0
            ' The line feed added above lets a name at the very end of the text meet a delimiter.
            ' ctr now counts name characters across all names, and once it passes 1000 no further
            ' @ is examined.
            Do
                strStart = InStr(Sqlcmd, "@")
                If strStart = 0 Then
                    Exit Do
                End If

                ' Overwrites this @ with ^ in place, so the next InStr finds the following @. The
                ' quote check below also looks for this ^.
                Mid(Sqlcmd, strStart, 1) = "^"

                Dim CharStr As String
                For strEnd = strStart + 1 To Sqlcmd.Length
                    CharStr = Mid(Sqlcmd, strEnd, 1)

                    ' The delimiter set includes @ itself, so "@a@b" yields @a and @b, while
                    ' letters, digits and underscores continue a name. Example: in "WHERE x =
                    ' @Cust AND" the space after Cust ends the name @Cust.
                    If InStr("~!@#$%^&*()+=-{}[]';:<>,.?/\|*" & Space(1) & """" & vbLf & vbTab & vbCr, CharStr) Then

                        ' Quote protection routine
                        If InStr(1, Sqlcmd, "'^" & ParamName & "'") Then IsQuoteProtected = True
                        ' When the text already holds '^name', a quoted occurrence that has been
                        ' marked, this name is taken as literal text and not collected. IsQuoteProtected is
                        ' cleared again after every name.
                        If IsQuoteProtected = False Then 'IsQuoteProtected = TRUE only when you have quote protection along with the parameter
                            If ParamName <> "" Then
                                LastParamIndex = LastParamIndex + 1

                                ' ReDim Preserve grows the array by one entry per name collected.
                                ReDim Preserve Param(LastParamIndex)
                                Param(LastParamIndex) = New String() {"@" & ParamName, ""}
                            End If
                        End If
                        IsQuoteProtected = False
                        ParamName = ""
                        Exit For
                    End If

                    ParamName = ParamName + CharStr
                    ctr = ctr + 1
                Next
            Loop While ctr <= 1000

            If LastParamIndex = -1 Then
                Return Nothing
            End If

            ' Bubble sort by name length, longest first, so replacing names later never cuts into
            ' a longer name that starts with a shorter one. Example: @a, @abc, @ab become @abc,
            ' @ab, @a.
            Updated = True
            Do While Updated = True
                Updated = False
                For x = 0 To LastParamIndex - 1
                    If Param(x)(0).Length < Param(x + 1)(0).Length Then
                        arr = Param(x)
                        Param(x) = Param(x + 1)
                        Param(x + 1) = arr
                        Updated = True
                    End If
                Next
            Loop

            Return Param
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses the controls stored through pSQLEditorFormControls, which must be set before this is
    ''' called.
    ''' </summary>
    Public Sub ExecuteSQL()
        Call RunSql(SQLEditorFormControls)
    End Sub

    ''' <summary>
    ''' Writes a record set into the first sheet of the spreadsheet control. Without paging, the
    ''' sheet is reset and two header rows are built, [code path] above the description. With
    ''' paging, only the rows are rebuilt and the headers stay. Each cell gets its value, a format
    ''' by column data type and a back colour by row category. A progress window is used for
    ''' non-paged displays and for pages of more than 100 rows.
    ''' </summary>
    Public Sub DisplaySQLResults(ByVal rs As csDtoRecordSet, ByVal SpreadObj As FarPoint.Win.Spread.FpSpread, ByVal StatsbarObj As Object, Optional ByVal PagingOn As Boolean = False)
        Dim StartTime As Double
        StartTime = Microsoft.VisualBasic.DateAndTime.Timer
        Dim dt As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim Cur As New FarPoint.Win.Spread.CellType.CurrencyCellType
        Dim Pcent As FarPoint.Win.Spread.CellType.PercentFormat
        Dim pbar As New frmProgress(Me)
        Dim i, j As Integer
        Try
            With StatsbarObj
                .items(0).text = oAgora.Culture.TransMes("@DATA_DISPLAY_R")
                .items(2).text = ""
                .items(3).text = ""
            End With

            System.Windows.Forms.Application.DoEvents()

            If PagingOn = False Then
                SpreadObj.Reset()
            Else
                SpreadObj.Sheets(0).RowCount = 0
                ' Paging keeps the columns and headers of the first page and only resizes the rows
                ' to the new page.
                SpreadObj.Sheets(0).RowCount = UBound(rs.Item) + 1
            End If

            SpreadObj.Sheets(0).RowHeader.Columns(0).Width = 50
            If Not rs.Columns.Item Is Nothing Then
                If PagingOn = False Then

                    ' The progress maximum is the last column index, or 1 when there is only one
                    ' column. With 5 columns it is 4, and since the bar starts at 1 it is full
                    ' before the last column is written.
                    Call SetProgressBar(pbar, oAgora.Culture.TransMes("@DISPLAYING%", oAgora.Culture.TransMes("@COLUMN_HEADERS")) & "...", IIf(UBound(rs.Columns.Item) = 0, 1, IIf(UBound(rs.Columns.Item) = 0, 1, UBound(rs.Columns.Item))))
                    pbar.Show()

                    System.Windows.Forms.Application.DoEvents()
                    With SpreadObj.Sheets(0)
                        .ColumnHeaderRowCount = 2
                        .ColumnCount = UBound(rs.Columns.Item) + 1
                        If rs.Item Is Nothing = False Then
                            .RowCount = UBound(rs.Item) + 1
                        Else
                            .RowCount = 0
                        End If
                    End With

                    For i = 0 To UBound(rs.Columns.Item)
                        SpreadObj.Sheets(0).ColumnHeader.RowCount = 2
                        SpreadObj.Sheets(0).ColumnHeader.Cells(0, i).Text = "[" & rs.Columns.Item(i).CodePath & "]"
                        SpreadObj.Sheets(0).ColumnHeader.Cells(1, i).Text = rs.Columns.Item(i).Description
                        SpreadObj.Sheets(0).ColumnHeader.Columns(i).Width = 150
                        pbar.pbProgress.PerformStep()
                        System.Windows.Forms.Application.DoEvents()
                    Next
                End If
            End If
            ' A record set with columns but no rows leaves an empty sheet with headers, and the
            ' display time and row count are not written.
            If rs.Item Is Nothing Then
                If PagingOn = False Then
                    pbar.Close()
                Else
                    If UBound(rs.Item) >= 100 Then
                        pbar.Close()
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
                Exit Sub
            End If
            ' Rows are written only when the first row has a value array. Each row's Value must be
            ' an Object array with at least rs.ColumnCount entries.
            If Not rs.Item(0).Value Is Nothing Then
                If PagingOn = False Then
                    Call SetProgressBar(pbar, oAgora.Culture.TransMes("@DATA_DISPLAY_R") & "...", IIf(UBound(rs.Item) = 0, 1, UBound(rs.Item)))
                Else
                    If UBound(rs.Item) >= 100 Then
                        Call SetProgressBar(pbar, oAgora.Culture.TransMes("@DATA_DISPLAY_R") & "...", IIf(UBound(rs.Item) = 0, 1, UBound(rs.Item)))
                        pbar.Show()
                    End If
                End If

                System.Windows.Forms.Application.DoEvents()

                For j = 0 To UBound(rs.Item)
                    System.Windows.Forms.Application.DoEvents()

                    For i = 0 To rs.ColumnCount - 1
                        With SpreadObj.Sheets(0)
                            ' SetValue writes the raw value. The data-type cases below then
                            ' rewrite date and time cells as formatted text, and give currency and
                            ' batch-number cells a currency cell type.
                            .SetValue(j, i, CType(rs.Item(j).Value, Object())(i))

                            System.Windows.Forms.Application.DoEvents()
                            Select Case rs.Columns.Item(i).DataType
                                Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_DATE
                                    .Cells(j, i).Value = Microsoft.VisualBasic.Format(CDate(.Cells(j, i).Value), "Short Date")
                                Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_DATE_TIME
                                    ' Date-times use the current culture's short date plus short
                                    ' time pattern; time stamps below use short date plus long
                                    ' time.
                                    Dim DateWithTimeFormat As String = _
                                    System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern _
                                    & " " & _
                                    System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                                    .Cells(j, i).Value = Microsoft.VisualBasic.Format(CDate(.Cells(j, i).Value), DateWithTimeFormat)
                                Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_TIME_STAMP
                                    Dim DateWithTimeFormat As String = _
                                    System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern _
                                    & " " & _
                                    System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
                                    .Cells(j, i).Value = Microsoft.VisualBasic.Format(CDate(.Cells(j, i).Value), DateWithTimeFormat)
                                Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_CUR
                                    Cur.ShowCurrencySymbol = True
                                    .Cells(j, i).CellType = Cur
                                Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_BATCHNO
                                    .Cells(j, i).CellType = Cur
                                Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_TIME
                                    .Cells(j, i).Value = Microsoft.VisualBasic.Format(CDate(.Cells(j, i).Value), "HH:mm")
                                Case LS_ALCHEMY_FIELD_VARTYPE.LS_VT_TIME_SEC
                                    .Cells(j, i).Value = Microsoft.VisualBasic.Format(CDate(.Cells(j, i).Value), "HH:mm:ss")
                            End Select

                            Select Case rs.Item(j).Category
                                Case csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.rs_row_data
                                Case csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.rs_row_sub_total
                                    .Cells(j, i).BackColor = Drawing.Color.LightGray
                                Case csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.rs_row_total
                                    .Cells(j, i).BackColor = Drawing.Color.LightBlue
                                Case csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.rs_row_grand_total
                                    .Cells(j, i).BackColor = Drawing.Color.LightGreen
                                Case Else
                                    .Cells(j, i).BackColor = Drawing.Color.LightSalmon
                            End Select
                            System.Windows.Forms.Application.DoEvents()
                        End With
                    Next
                    ' The row loop stops after row j when pbar.btnCancel.DialogResult is Cancel.
                    ' The sheet is then cut to j + 1 rows and that count is shown.
                    If pbar.btnCancel.DialogResult = DialogResult.Cancel Then
                        Exit For
                    End If
                    If PagingOn = False Then
                        pbar.pbProgress.PerformStep()
                    Else
                        If UBound(rs.Item) >= 100 Then
                            pbar.pbProgress.PerformStep()
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If

            With StatsbarObj
                .items(0).text = oAgora.Culture.TransMes("@READY")
                .items(2).text = oAgora.Culture.TransMes("@DISPLAY") & ": " & Microsoft.VisualBasic.Format(Microsoft.VisualBasic.DateAndTime.Timer - StartTime, "0.0000") & " secs"
                If pbar.btnCancel.DialogResult = DialogResult.Cancel Then
                    .items(3).Text = oAgora.Culture.TransMes("@ROWS") & ": " & j + 1
                    SpreadObj.Sheets(0).RowCount = j + 1
                Else
                    .items(3).Text = oAgora.Culture.TransMes("@ROWS") & ": " & UBound(rs.Item) + 1
                End If

            End With

            If PagingOn = False Then
                pbar.Close()
            Else
                If UBound(rs.Item) >= 100 Then
                    pbar.Close()
                End If
            End If
            System.Windows.Forms.Application.DoEvents()
            ' Runs after the grid is filled and the progress window has been closed.
            UserCtrlSQLEditor.DoPaging(rs)
            System.Windows.Forms.Application.DoEvents()

            System.Windows.Forms.Application.UseWaitCursor = False

        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            If PagingOn = False Then
                pbar.Close()
            Else
                If UBound(rs.Item) >= 100 Then
                    pbar.Close()
                End If
            End If
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.UseWaitCursor = False
        End Try
    End Sub

    ''' <summary>
    ''' Shows the first superfield's hierarchy in a new lookup window and returns "hierarchy" on OK
    ''' or "hierarchyCancel" otherwise, the two words GetTableListNEW reacts to. Each top-level item
    ''' becomes a node captioned Value(0) with a ".." child. When the engine returns messages, the
    ''' window is disposed and neither word is returned.
    ''' </summary>
    Private Function SuperfieldsAsHierarchyList(ByVal obj As csDtoFieldList) As String
        Dim i As Integer
        Dim oFeedBackList1, oFeedBackList2 As csDtoQueryFeedBackList
        Dim oSuperFieldList As csDtoQuerySuperFieldValueList = Nothing
        oFeedBackList1 = Nothing
        oFeedBackList2 = Nothing
        Dim oHierLookup As csDtoLookupHierarchyList
        Dim oLookup As New csDtoLookup
        Dim Setting As New clsNodeProperties
        Dim ParentNODE, RootNODE As New TreeNode

        Try
            LookupForm = New frmLookupWindow(Me)
            'Clear CNTRL
            pLookupWindow.tvSuperfields.Nodes.Clear()

            pLookupWindow.lvLookup.Visible = False
            pLookupWindow.tvSuperfields.Visible = True

            'get the available area toid
            oFeedBackList1 = oAgora.Fenteno.Query.FieldLookupGet(Query, obj.Item(0).CodePath, oLookup)

            If Not oFeedBackList1.Item Is Nothing Then
                For i = 0 To UBound(oFeedBackList1.Item)
                    Microsoft.VisualBasic.MsgBox(oFeedBackList1.Item(i).UserMessage)
                Next
                GoTo Endit
            End If
            oHierLookup = oLookup.Details

            For i = 0 To UBound(oHierLookup.Item)
                'Add root node
                RootNODE = New TreeNode
                RootNODE.Text = ".."
                Setting = New clsNodeProperties
                With oHierLookup.Item(i)
                    ' The Tag fields are reused: ProductCode holds ParentCode, ProductInfo holds
                    ' ChildCode, TableUserCode holds FilterCode and CodePath holds the superfield
                    ' path. DisplayHierarchyList reads TableUserCode and CodePath back from such a
                    ' node.
                    ParentNODE = pLookupWindow.tvSuperfields.Nodes.Add(.Value(0))
                    Setting.ProductCode = .ParentCode
                    Setting.CodePath = obj.Item(0).CodePath
                    Setting.ProductInfo = .ChildCode
                    Setting.Category = .Category
                    Setting.TableUserCode = .FilterCode
                    ParentNODE.Tag = Setting
                    ParentNODE.Nodes.AddRange(New TreeNode() {RootNODE})
                End With

            Next

            System.Windows.Forms.Application.UseWaitCursor = False
            System.Windows.Forms.Application.DoEvents()
            pLookupWindow.ShowDialog()

            If pLookupWindow.DialogResult = Windows.Forms.DialogResult.OK Then
                SuperfieldsAsHierarchyList = "hierarchy"
            Else
                SuperfieldsAsHierarchyList = "hierarchyCancel"
            End If

Endit:
            ' The window is disposed on both the normal path and the message path.
            pLookupWindow.Dispose()
            Exit Function
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try

    End Function

    ''' <summary>
    ''' Replaces a hierarchy node's children with the next level. It puts the node's TableUserCode
    ''' into oLookup.Value(1) and asks FieldLookupGet for the lookup at the node's CodePath. Each
    ''' item becomes a child captioned Value(0) whose CodePath is the item's ChildCode, so a call on
    ''' that child looks up at that path. The node's Tag must be a clsNodeProperties.
    ''' </summary>
    Public Sub DisplayHierarchyList(ByVal TNode As Windows.Forms.TreeNode)

        Dim oFeedBackList1, oFeedBackList2 As csDtoQueryFeedBackList
        Dim oSuperFieldList As csDtoQuerySuperFieldValueList = Nothing
        Dim i As Integer
        oFeedBackList1 = Nothing
        oFeedBackList2 = Nothing
        Dim oHierLookup As csDtoLookupHierarchyList
        Dim oLookup As New csDtoLookup
        Dim Setting As New clsNodeProperties
        Dim ParentNODE, RootNODE As New TreeNode
        Try
            TNode.Nodes.Clear()
            Setting = TNode.Tag
            oLookup.Value(1) = Setting.TableUserCode

            'get the available list
            oFeedBackList1 = oAgora.Fenteno.Query.FieldLookupGet(Query, Setting.CodePath, oLookup)

            If Not oFeedBackList1.Item Is Nothing Then
                For i = 0 To UBound(oFeedBackList1.Item)
                    Microsoft.VisualBasic.MsgBox(oFeedBackList1.Item(i).UserMessage)
                Next
                Exit Sub
            End If
            oHierLookup = oLookup.Details

            For i = 0 To UBound(oHierLookup.Item)
                'Add root node
                RootNODE = New TreeNode
                Dim setting2 As New clsNodeProperties
                RootNODE.Text = ".."
                With oHierLookup.Item(i)

                    ParentNODE = New TreeNode
                    setting2.ProductCode = .ParentCode
                    setting2.CodePath = .ChildCode
                    setting2.Category = .Category
                    setting2.TableUserCode = .FilterCode
                    ParentNODE.Text = .Value(0)
                    ParentNODE.Tag = setting2
                    TNode.Nodes.AddRange(New TreeNode() {ParentNODE})
                End With
            Next
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try
    End Sub

    ''' <summary>
    ''' Gives the next level for nodes tagged with HierarchyProperties. oLookup.Value(1) gets the
    ''' node's ChildCode, and the lookup runs at its SelectedCodePath. For Category 50, only items
    ''' with a non-empty ParentCode whose FilterCode contains the node's FilterCode followed by \
    ''' are added: node A keeps items A\B and A\C but skips C\D. Children inherit SelectedCodePath
    ''' and get a ".." child unless their Value(0) is &lt;ALL&gt;.
    ''' </summary>
    Public Sub PopulateLookupList(ByVal TNode As Windows.Forms.TreeNode)
        Dim i As Integer
        Dim oFeedBackList1, oFeedBackList2 As csDtoQueryFeedBackList
        Dim oSuperFieldList As csDtoQuerySuperFieldValueList = Nothing
        oFeedBackList1 = Nothing
        oFeedBackList2 = Nothing
        Dim oHierLookup As csDtoLookupHierarchyList
        Dim oLookup As New csDtoLookup
        Dim Setting As New HierarchyProperties
        Dim ParentNODE, RootNODE As New TreeNode
        Try
            TNode.Nodes.Clear()
            Setting = TNode.Tag
            oLookup.Value(1) = Setting.ChildCode

            'get the available list
            oFeedBackList1 = oAgora.Fenteno.Query.FieldLookupGet(Query, Setting.SelectedCodePath, oLookup)

            If Not oFeedBackList1.Item Is Nothing Then
                For i = 0 To UBound(oFeedBackList1.Item)
                    Microsoft.VisualBasic.MsgBox(oFeedBackList1.Item(i).UserMessage)
                Next
                Exit Sub
            End If
            oHierLookup = oLookup.Details

            For i = 0 To UBound(oHierLookup.Item)
                'Add root node
                RootNODE = New TreeNode
                Dim setting2 As New HierarchyProperties
                RootNODE.Text = ".."
                With oHierLookup.Item(i)
                    If Setting.Category = 50 Then
                        If .ParentCode <> "" Then
                            If InStr(.FilterCode, Setting.FilterCode & "\") Then
                                ParentNODE = TNode.Nodes.Add(.Value(0))
                                setting2.ParentCode = .ParentCode
                                setting2.ChildCode = .ChildCode
                                setting2.FilterCode = .FilterCode
                                setting2.SelectedCodePath = Setting.SelectedCodePath
                                setting2.Value0 = .Value(0)
                                setting2.Value1 = .Value(1)
                                setting2.ParentID = .ParentID
                                ParentNODE.Tag = setting2
                                If .Value(0) <> "<ALL>" Then _
                                ParentNODE.Nodes.AddRange(New TreeNode() {RootNODE})
                            End If
                        End If
                    Else
                        ParentNODE = TNode.Nodes.Add(.Value(0))
                        setting2.ParentCode = .ParentCode
                        setting2.ChildCode = .ChildCode
                        setting2.FilterCode = .FilterCode
                        setting2.SelectedCodePath = Setting.SelectedCodePath
                        setting2.Value0 = .Value(0)
                        setting2.Value1 = .Value(1)
                        setting2.ParentID = .ParentID
                        ParentNODE.Tag = setting2
                        If .Value(0) <> "<ALL>" Then _
                        ParentNODE.Nodes.AddRange(New TreeNode() {RootNODE})
                    End If
                End With
            Next
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try
    End Sub

    ''' <summary>
    ''' Clicks the list control's Display Lookup menu item in code when a node is selected, so that
    ''' item's Click handler does the work.
    ''' </summary>
    Public Sub DisplayLookupList()
        Try
            If Not UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode Is Nothing Then
                UserCtrlFentenoListNEW.DisplayLookupToolStripMenuItem.PerformClick()
            End If
            Exit Sub
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try

    End Sub

    ''' <summary>
    ''' Keeps one modeless find window, created on first use and stored in FindForm. It is shown on
    ''' top of other windows and prefilled with the last FindText.
    ''' </summary>
    Public Sub FindTextNEW()
        '---------------------------
        ' Invoke find common dialog
        '---------------------------
        '
        If FindForm Is Nothing Then
            FindForm = New frmFind(Me)
        End If

        Try
            'Display Common Dialog box
            FindForm.TopMost = True
            FindForm.Show()

            'Get entered Find string and Save it
            FindForm.txtboxFind.Text = FindText

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
           "Datalink SQL")
        End Try

    End Sub

    ''' <summary>
    ''' Drops the reference so the next FindTextNEW builds a new window; the form itself is not
    ''' closed here.
    ''' </summary>
    Public Sub FindFormClose()
        'Set find form object to nothing
        Try
            If Not FindForm Is Nothing Then
                FindForm = Nothing
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
           "Datalink SQL")
        End Try
    End Sub

    ''' <summary>
    ''' Set by FindTextCheck and SearchNodes once a match is selected, and checked by the search
    ''' loops to stop. StartFindText clears it at the start of each pass.
    ''' </summary>
    Dim ExitSearchFunction As New Boolean
    ''' <summary>
    ''' Searches for FindText starting below the selected node. It checks that node's subtrees
    ''' first, then following nodes via NextNode or NextVisibleNode with their subtrees. It stops at
    ''' the next top-level node, so the search stays inside the current product. The first match is
    ''' selected. When nothing is found, Yes restarts from that product's root and No ends the
    ''' search. Nothing selected means no search.
    ''' </summary>
    Public Sub StartFindText()
        Dim XNode As TreeNode
        Dim cNode As New TreeNode
        Dim psearchnode As New TreeNode
        Dim RootNode As New TreeNode
        If UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode Is Nothing Then
            Exit Sub
        End If
        RootNode = UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode
        ' Walking up Level parents from the selection reaches its top-level node, which the search
        ' restarts from. A field at level 3 goes up three times.
        For x As Integer = 0 To UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.Level - 1
            RootNode = RootNode.Parent
        Next
        'Start from next node or top node of treeview and keep exploring
        'entire tree to search the given string
        While True
            Try
                ExitSearchFunction = False

                'Check if currently selected node have children nodes
                '-----------------------------------------------------
                If UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.Nodes.Count > 0 Then
                    For Each XNode In UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.Nodes
                        cNode = XNode

                        'Search child nodes of current selected node
                        '-------------------------------------------
                        SearchNodes(cNode)

                        If ExitSearchFunction Then
                            Exit Sub
                        End If
                    Next

                    'If currnet node does not have next then exit sub
                    If cNode.NextNode Is Nothing And cNode.NextVisibleNode Is Nothing Then
                        ' EndSearch sits just before the Catch, so this jump also ends at the
                        ' not-found prompt below. The test uses the last child searched.
                        GoTo EndSearch
                    End If
                End If

                'Get next visible node of treeview
                If Not UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.NextNode Is Nothing Then
                    psearchnode = UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.NextNode()
                Else
                    psearchnode = UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.NextVisibleNode()
                End If

                'Nothing found! Search : NextVisibleNode is responsible to search node in all visible nodes
                If psearchnode Is Nothing Then
                    GoTo EndofSearch  'Goto end of search procedure
                End If

                Do
                    'Call Function which compares node text and search Text,
                    'If  both are matching then select node in treeview and exit function.
                    'Also Set ExitSearchFunctione true
                    '------------------------------------------------------------------------
                    If FindTextCheck(psearchnode, psearchnode.Text, FindText) Then Exit Sub


                    If psearchnode.Nodes.Count <> 0 Then
                        For Each XNode In psearchnode.Nodes
                            cNode = XNode
                            'Call Function which compares node text and search Text,
                            'If  both are matching then select node in treeview and exit function.
                            'Also Set ExitSearchFunctione true
                            '-------------------------------------------------------------------------
                            SearchNodes(cNode)
                            If ExitSearchFunction Then Exit Sub
                        Next

                    End If
                    'Get next visible or next node from treeview
                    If Not psearchnode.NextNode Is Nothing Then
                        ' A next node at level 0 is another product, so the search of this product
                        ' is over.
                        If psearchnode.NextNode.Level = 0 Then GoTo EndofSearch
                        psearchnode = psearchnode.NextNode
                    Else
                        If Not psearchnode.NextVisibleNode Is Nothing Then
                            If psearchnode.NextVisibleNode.Level = 0 Then GoTo EndofSearch
                            psearchnode = psearchnode.NextVisibleNode
                        Else
                            GoTo EndofSearch
                        End If
                    End If

                    If psearchnode Is Nothing Then GoTo EndofSearch
                Loop Until ExitSearchFunction = True
                Exit Sub    'Exit sub when work completes

EndSearch:                     'Node doesn't exist, leave proceduire
            Catch ex As System.Exception
                If FindForm Is Nothing = False Then FindForm.TopMost = False
                MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                       "Datalink SQL")
                If FindForm Is Nothing = False Then FindForm.TopMost = True

            End Try

EndofSearch:      'Display message and look for searching text in top (root node) node of treeview

            If FindForm Is Nothing = False Then
                FindForm.TopMost = False
            End If
            ' Yes makes the product root the selection, and the While loop searches again from its
            ' children; No leaves the loop.
            If (MsgBox("End of search. Search string not found." & Microsoft.VisualBasic.Chr(13) & Microsoft.VisualBasic.Chr(10) & "Do you want to continue searching from the top", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Datalink SQL") = MsgBoxResult.Yes) Then
                If FindForm Is Nothing = False Then
                    FindForm.TopMost = True
                End If
                'Start search again from Top : Continue While loop in Sub Search
                UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode = RootNode

            Else
                Exit While
            End If

        End While     'Again start searching from top

        If FindForm Is Nothing = False Then
            FindForm.TopMost = True
        End If
    End Sub

    ''' <summary>
    ''' Compares a node's text with the search text in one of four ways: case-insensitive contains
    ''' (the default), case-sensitive contains, case-insensitive whole text, or case-sensitive whole
    ''' text. Whole word here means the entire node text must equal the search text. Example:
    ''' "sales" finds "Sales Ledger" by default, but with whole word on only a node whose text is
    ''' "Sales". A match selects the node and sets ExitSearchFunction.
    ''' </summary>
    Private Function FindTextCheck(ByVal n As TreeNode, ByVal findstring1 As String, ByVal findstring2 As String) As Boolean
        Try
            'Compare given string with node text and return true or false
            If chkFindMatchCase = False And chkFindMatchWholeWord = False Then
                If InStr(1, LCase(findstring1), LCase(findstring2), CompareMethod.Binary) Then
                    Call SelectNodeNEW(n)
                    ExitSearchFunction = True
                    Return True
                End If
            ElseIf chkFindMatchCase = True And chkFindMatchWholeWord = False Then
                If InStr(1, findstring1, findstring2, CompareMethod.Binary) Then
                    Call SelectNodeNEW(n)
                    ExitSearchFunction = True
                    Return True
                End If
            ElseIf chkFindMatchCase = False And chkFindMatchWholeWord = True Then
                If LCase(findstring1) = LCase(findstring2) Then
                    Call SelectNodeNEW(n)
                    ExitSearchFunction = True
                    Return True
                End If
            ElseIf chkFindMatchCase = True And chkFindMatchWholeWord = True Then
                If findstring1 = findstring2 Then
                    Call SelectNodeNEW(n)
                    ExitSearchFunction = True
                    Return True
                End If
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                  "Datalink SQL")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Depth-first search of a subtree. It checks the node itself, then each child, recursing into
    ''' children that have children, and stops as soon as ExitSearchFunction is set. Callers read
    ''' ExitSearchFunction, not the return value.
    ''' </summary>
    Private Function SearchNodes(ByVal n As TreeNode) As Boolean

        Try
            Dim nodeCounter As Integer = 0
            'Before searching child nodes of given node, check node text with search string
            If FindTextCheck(n, n.Text, FindText) = True Then
                ExitSearchFunction = True

                GoTo EndSearching
            End If

            For nodeCounter = 0 To n.Nodes.Count - 1
                If ExitSearchFunction Then
                    GoTo EndSearching
                End If
                'Compare every child node with given string
                If FindTextCheck(n.Nodes(nodeCounter), n.Nodes(nodeCounter).Text, FindText) = True Then
                    ExitSearchFunction = True
                    GoTo EndSearching
                End If

                'Loop it self and search in child nodes of this node
                If n.Nodes(nodeCounter).Nodes.Count >= 1 Then
                    SearchNodes(n.Nodes(nodeCounter))
                End If

            Next


EndSearching:        'Done searching, Exit function

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                            "Datalink SQL")
        End Try

    End Function

    ''' <summary>
    ''' Looks for FindText only among the later siblings of the selected node, using a
    ''' case-sensitive contains, and selects the first hit. An empty FindText first shows FindForm
    ''' as a dialog. When the selection is the last child, it shows the end-of-search message and
    ''' scans the siblings from the first. The selected node must have a parent.
    ''' </summary>
    Public Sub FindNextNEW()

        Try

            Dim coll As Object
            If FindText = "" Then
                If FindForm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
            End If
            coll = UserCtrlFentenoListNEW.tvFentenoListNew.Nodes.Find(FindText, True)

            Dim index As Integer
            Dim eachnodeinparent As TreeNode
            If UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.Index + 1 > UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.Parent.Nodes.Count - 1 Then
                index = 0
                MsgBox(oAgora.Culture.TransMes("@SEARCH_END") & oAgora.Culture.TransMes("@SEARCH_NOT_FND"), MsgBoxStyle.Information, oAgora.Culture.TransMes("@FIND&"))
            Else
                index = UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.Index + 1
            End If

            'Search node with given search string
            '-------------------------------------
            For parentcntr As Integer = index To UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.Parent.Nodes.Count - 1
                eachnodeinparent = UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.Parent.Nodes(parentcntr)
                If InStr(eachnodeinparent.Text, FindText, CompareMethod.Binary) <> 0 Then
                    Call SelectNodeNEW(eachnodeinparent)
                    Exit Sub
                End If
            Next

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
            "Datalink SQL")
        End Try

    End Sub

    ''' <summary>
    ''' Expands the parent so the match can be seen, selects the node and scrolls it into view.
    ''' </summary>
    Private Sub SelectNodeNEW(ByVal NodeToSelect As TreeNode)
        Try

            'Expand the tree view so the selected node is visible
            NodeToSelect.Parent.Expand()
            UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode = NodeToSelect
            UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode = NodeToSelect
            UserCtrlFentenoListNEW.tvFentenoListNew.SelectedNode.EnsureVisible()


        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
            "Datalink SQL")
        End Try
    End Sub

    ''' <summary>
    ''' Scans a node collection. An untagged node that is the only one in the collection removes its
    ''' parent node, and the whole branch goes with it. Tagged nodes are left as they are.
    ''' </summary>
    Private Sub CleanUpTreeNEW(ByVal tv As TreeNodeCollection)

        Dim i As Integer
        Dim Setting As clsNodeProperties
        Try
            For i = 0 To tv.Count - 1
                If i > tv.Count - 1 Then Exit Sub
                Setting = tv.Item(i).Tag
                If Not Setting Is Nothing Then
                    If Setting.Category = 1 Then

                    End If
                Else
                    If tv.Count - 1 = 0 Then
                        tv.Item(i).Parent.Remove()
                    End If
                End If

            Next
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try

    End Sub

    ''' <summary>
    ''' Removes only the first child whose text is exactly "...", the placeholder of product, lookup
    ''' and superfield value nodes. The ".." children of table and branch nodes are not matched.
    ''' </summary>
    Public Sub RemoveDummyNEW(ByVal tvSelectedItem As TreeNode)
        Dim i As Integer
        Try
            For i = 0 To tvSelectedItem.Nodes.Count - 1
                If tvSelectedItem.Nodes.Item(i).Text = "..." Then
                    tvSelectedItem.Nodes.Item(i).Remove()
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try

    End Sub

    ''' <summary>
    ''' Resets the tree to unloaded products. It clears the shared Query and raises
    ''' QueryModeTypeChange. For each top-level node it resets ExpandedOnce, removes all children,
    ''' and adds a fresh "..." unless the caption holds the translated access-denied text. Denied
    ''' products therefore stay without a placeholder, as GetProductListNEW left them.
    ''' </summary>
    Public Sub RefreshTreeNEW()

        Dim i As Integer
        Dim NodeNew As TreeNode
        Dim Setting As New clsNodeProperties

        Try
            Application.UseWaitCursor = True
            Application.DoEvents()
            If Not (Query Is Nothing) Then
                Query = Nothing
            End If
            QueryModeChange()

            For i = 0 To UserCtrlFentenoListNEW.tvFentenoListNew.Nodes.Count - 1
                If Not UserCtrlFentenoListNEW.tvFentenoListNew.Nodes(i) Is Nothing Then
                    NodeNew = New TreeNode
                    NodeNew.Text = "..."
                    Call SetTvExpandedOnceTag(UserCtrlFentenoListNEW.tvFentenoListNew.Nodes(i), False)

                    UserCtrlFentenoListNEW.tvFentenoListNew.Nodes(i).Nodes.Clear()

                    If InStr(1, UserCtrlFentenoListNEW.tvFentenoListNew.Nodes(i).Text, _
                               oAgora.Culture.TransMes("@ACCESS_DEN")) = 0 Then
                        UserCtrlFentenoListNEW.tvFentenoListNew.Nodes(i).Nodes.AddRange(New TreeNode() {NodeNew})
                    End If
                    UserCtrlFentenoListNEW.tvFentenoListNew.CollapseAll()
                End If
            Next

            Application.UseWaitCursor = False
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation)
            Application.UseWaitCursor = False
            Application.DoEvents()
        End Try

    End Sub

    ''' <summary>
    ''' Removes each child whose Tag Category is 1 and whose only child is the "..." placeholder.
    ''' After a removal, i steps back one so the child that moved into that index is checked next,
    ''' and the i &gt;= Count test ends the loop once the shorter list is passed. Example: children
    ''' A, B, C with B removed: i goes 1, back to 0, then 1 checks C. Every child must carry a
    ''' clsNodeProperties Tag.
    ''' </summary>
    Public Sub CleanUpTree(ByVal xNode As TreeNode)
        Dim i As Integer = 0
        Dim Setting As clsNodeProperties
        Try
            With xNode
                For i = 0 To .Nodes.Count - 1
                    Setting = New clsNodeProperties
                    If i >= .Nodes.Count Then Exit For
                    Setting = .Nodes(i).Tag
                    If Setting.Category = 1 Then
                        If .Nodes(i).Nodes.Count = 1 And .Nodes(i).LastNode.Text = "..." Then
                            .Nodes(i).Remove()
                            i = i - 1
                        End If
                    End If
                Next
            End With
            Application.UseWaitCursor = False
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL CleanTREE")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the Expanded flag into the node's clsNodeProperties Tag. A node without such a Tag
    ''' raises an error that is shown in a message box.
    ''' </summary>
    Public Sub SetTvExpandedTag(ByVal tv As TreeNode, ByVal Xpanded As Boolean)
        Try
            Dim Setting As New clsNodeProperties
            Setting = tv.Tag
            Setting.Expanded = Xpanded
            tv.Tag = Setting
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try
    End Sub

    ''' <summary>
    ''' The product overload of GetProductListNEW sets ExpandedOnce True after loading tables, and
    ''' RefreshTreeNEW sets it False when it clears them.
    ''' </summary>
    Public Sub SetTvExpandedOnceTag(ByVal tv As TreeNode, ByVal XpandedOnce As Boolean)
        Try
            Dim Setting As New clsNodeProperties

            Setting = tv.Tag
            Setting.ExpandedOnce = XpandedOnce
            tv.Tag = Setting
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try
    End Sub

#End Region

#Region "PropertyListFunctionality"
    ''' <summary>
    ''' Shows product details in the property grid; trSelection is not read. Setting Fenteno to
    ''' Nothing afterwards does not clear the grid, which holds its own reference.
    ''' </summary>
    Public Sub DisplayFentenoPropertiesOnPropertyGridNEW(ByVal trSelection As TreeNode, ByVal ProductItem As Object)
        Dim oProductItem As csDtoProductItem
        Dim Fenteno As New FentenoProperties
        Try
            oProductItem = ProductItem
            With oProductItem
                Fenteno.Code = .FentenoCode
                Fenteno.Description = .Description
                Fenteno.SubCode = .AlriVikubCode
                Fenteno.Version = .Version
                Fenteno.CompileDate = .CompileDate
                Fenteno.HasSuperField = .HasSuperFields
            End With

            UserCtrlPropertyList.pgProperties.SelectedObject = Fenteno
            Fenteno = Nothing
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fetches a table's details and shows them in the property grid. It sets the shared
    ''' Query.TableCode to the node's table and leaves it there, so later calls such as
    ''' GetFieldListNEW read that table. A non-empty feedback list leaves the grid as it was,
    ''' without a message.
    ''' </summary>
    Public Sub DisplayTablePropertiesOnPropertyGridNEW(ByVal trSelection As TreeNode)
        Dim oFeedBackList As csDtoQueryFeedBackList
        Dim oTableItem As csDtoTableItem = Nothing
        Dim Table As New TableProperties
        Dim Setting As New clsNodeProperties

        Setting = trSelection.Tag
        Try
            Query.TableCode = Setting.TableInternalCode
            oFeedBackList = oAgora.Fenteno.Table.DetailsGet(Query, oTableItem)
            If oFeedBackList.Item Is Nothing Then
                With oTableItem
                    Table.CodeInternal = .CodeInternal
                    Table.CodeEndUser = .CodeEndUser
                    Table.Description = .Description
                    Table.DescriptionExtended = .DecriptionExtended
                    Table.FilterGroup = .FilterGroup
                    With .Permissions
                        Table.SummaryLink = .SummaryLink
                        Table.SummaryRpt = .SummaryReport
                        Table.DetailReport = .DetailReport
                        Table.DataLink = .DataLink
                        Table.Task = .Tasks
                        Table.AllowDelete = .AllowDelete
                        Table.AllowInsert = .AllowInsert
                        Table.AllowUpdate = .AllowUpdate
                        Table.Hidden = .Hidden

                    End With
                End With

                UserCtrlPropertyList.pgProperties.SelectedObject = Table
            End If
            oFeedBackList = Nothing
            oTableItem = Nothing
            Table = Nothing
            Setting = Nothing
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a field's details. It switches Query.TableCode to the node's table when it differs and
    ''' asks FieldDetailsGet for the node's CodePath. Every detail is copied as text into a
    ''' FieldProperties for the grid. Engine messages are shown and leave the grid unchanged.
    ''' </summary>
    Public Sub DisplayItemPropertiesOnPropertyGridNEW(ByVal trSelection As TreeNode)
        Dim i As Integer
        Dim oFeedBackList As csDtoQueryFeedBackList
        Dim oFieldItem As csDtoFieldItem = Nothing
        Dim Setting As New clsNodeProperties
        Dim Field As New FieldProperties
        Try

            Setting = trSelection.Tag
            If Query.TableCode <> Setting.TableInternalCode Then
                Query.TableCode = Setting.TableInternalCode
            End If
            oFeedBackList = oAgora.Fenteno.Query.FieldDetailsGet(Query, Setting.CodePath, oFieldItem)
            If Not oFeedBackList.Item Is Nothing Then
                For i = 0 To UBound(oFeedBackList.Item)
                    Microsoft.VisualBasic.MsgBox(oFeedBackList.Item(i).UserMessage)
                    If oFeedBackList.Item(i).Category = LS_DATALINK_USER_MESSAGE_CATEGORY.um_structure_version_mismatch _
                        Or oFeedBackList.Item(i).Category = LS_DATALINK_USER_MESSAGE_CATEGORY.um_user_validate Then
                        Exit Sub
                    End If
                Next
                Exit Sub
            End If
            With Field
                .CodePath = oFieldItem.CodePath
                .Description = oFieldItem.Description.ToString
                .DescriptionWithPath = oFieldItem.DescriptionWithPath.ToString
                .Comments = oFieldItem.Comments.ToString
                .Category = oFieldItem.Category.ToString
                .DataType = oFieldItem.DataType.ToString
                .Depth = oFieldItem.Attributes.Depth.ToString
                .IsMeasure = oFieldItem.Attributes.IsMeasure.ToString
                .IsSpecial = oFieldItem.Attributes.IsSpecial.ToString
                .MaxLength = oFieldItem.Attributes.MaxLength.ToString
                .DecimalPlaces = oFieldItem.Attributes.DecimalPlaces.ToString
                .LookupCategory = oFieldItem.Attributes.LookupCategory.ToString
                .IsHeader = oFieldItem.Rules.IsHeader.ToString
                .IsJoin = oFieldItem.Rules.IsJoin.ToString
                .IsJoinLookup = oFieldItem.Rules.IsJoinLookup.ToString
                .FilterMode = oFieldItem.Rules.FilterMode.ToString
                .AllowOutput = oFieldItem.Rules.AllowOutput.ToString
                .AllowMultipleFilters = oFieldItem.Rules.AllowMultipleFilters.ToString
                .AllowLikeSearches = oFieldItem.Rules.AllowLikeSearches.ToString
                .AllowComparisonOperators = oFieldItem.Rules.AllowComparisonOperators.ToString
                .AllowSegments = oFieldItem.Rules.AllowSegments.ToString
                .AllowHierarchies = oFieldItem.Rules.AllowHierarchies.ToString
                .Consolidation = oFieldItem.Rules.Consolidation.ToString
                .DependsOnTableModifierCodePath = oFieldItem.Rules.DependsOnTableModifierCodePath.ToString
            End With

            UserCtrlPropertyList.pgProperties.SelectedObject = Field
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows only the node text as the description and GROUP START as the category, without asking
    ''' the engine.
    ''' </summary>
    Public Sub DisplayOtherItemPropertiesOnPropertyGridNEW(ByVal trSelection As TreeNode)
        Dim oFieldItem As csDtoFieldItem = Nothing
        Dim Setting As New clsNodeProperties
        Dim Field As New FieldProperties
        Try

            Setting = trSelection.Tag
            With Field
                .Description = trSelection.Text
                .Category = "GROUP START"
            End With

            UserCtrlPropertyList.pgProperties.SelectedObject = Field
        Catch ex As Exception
            oAgora.Debug.ShowError(System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    Public Sub DisplayBlankOnPropertyList()
        UserCtrlPropertyList.pgProperties.SelectedObject = Nothing
    End Sub
#End Region

    Public Property pUserCtrlPropertyList() As Object
        Get
            Return UserCtrlPropertyList
        End Get
        Set(ByVal value As Object)
            UserCtrlPropertyList = value
        End Set
    End Property

    Public Property pUserCtrlFentenoListNEW() As UCFentenoListNew
        Get
            Return UserCtrlFentenoListNEW
        End Get
        Set(ByVal value As UCFentenoListNew)
            UserCtrlFentenoListNEW = value
        End Set
    End Property

    Public Property pUserCtrlSQLEditor() As UCSQLEditor
        Get
            Return UserCtrlSQLEditor
        End Get
        Set(ByVal value As UCSQLEditor)
            UserCtrlSQLEditor = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter names with their values as {name, value} pairs. RunSql merges new names into it,
    ''' passes it to frmParams, and after the dialog substitutes index 1 of each entry. It survives
    ''' between runs until replaced through pParamCollection.
    ''' </summary>
    Dim ParamCollection()() As String
    Public Property pParamCollection() As String()()
        Get
            Return ParamCollection
        End Get
        Set(ByVal value As String()())
            ParamCollection = value
        End Set
    End Property

    Public Property pSQLEditorForm() As System.Windows.Forms.Form
        Get
            Return SQLEditorForm
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            SQLEditorForm = value
        End Set
    End Property

    Public Property pLookupWindow() As frmLookupWindow
        Get
            Return LookupForm
        End Get
        Set(ByVal value As frmLookupWindow)
            LookupForm = value
        End Set
    End Property

    Public Property pQType() As Object
        Get
            Return QType
        End Get
        Set(ByVal value As Object)
            QType = value
        End Set
    End Property

    Public Property pQuery() As csDtoQueryItem
        Get
            Return Query
        End Get
        Set(ByVal value As csDtoQueryItem)
            Query = value
        End Set
    End Property

    Public Property pQueryMode() As Object
        Get
            Return QueryMode
        End Get
        Set(ByVal value As Object)
            QueryMode = value
        End Set
    End Property

    Public Property poAgora() As Agora.Gateway.csAgora
        Get
            Return oAgora
        End Get
        Set(ByVal value As Agora.Gateway.csAgora)
            oAgora = value
        End Set
    End Property

    Public Property pShowDebugWindow() As Boolean
        Get
            Return ShowDebugWindow
        End Get
        Set(ByVal value As Boolean)
            ShowDebugWindow = value
        End Set
    End Property

    ''' <summary>
    ''' Persists the flag as the default value of its own registry subkey under the current user.
    ''' When that subkey is missing, the field is set first, so CreateKeyRegistry writes the new
    ''' value into the subkeys it creates. Registry errors are ignored, and the field always takes
    ''' the new value.
    ''' </summary>
    Public Property pShowParameters() As Boolean
        Get
            Return ShowParameters
        End Get
        Set(ByVal value As Boolean)
            Try
                Dim key As Microsoft.Win32.RegistryKey
                key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\ShowParameters", True)
                If key Is Nothing = False Then
                    key.SetValue("", value)
                    key.Close()
                Else
                    ShowParameters = value
                    CreateKeyRegistry()
                End If
            Catch ex As Exception

            End Try
            ShowParameters = value
        End Set
    End Property

    ''' <summary>
    ''' Persisted the same way as pShowParameters, through its own subkey. ChangeTreeCodePath
    ''' applies the flag to the existing tree.
    ''' </summary>
    Public Property pHideCodePath() As Boolean
        Get
            Return HideCodePath
        End Get
        Set(ByVal value As Boolean)
            Try
                Dim key As Microsoft.Win32.RegistryKey
                key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\HideCodePath", True)
                If key Is Nothing = False Then
                    key.SetValue("", value)
                    key.Close()
                Else
                    HideCodePath = value
                    CreateKeyRegistry()
                End If
            Catch ex As Exception

            End Try
            HideCodePath = value
        End Set
    End Property

    ''' <summary>
    ''' Persisted the same way as pShowParameters, through its own subkey.
    ''' </summary>
    Public Property pHidePropPane() As Boolean
        Get
            Return HidePropPane
        End Get
        Set(ByVal value As Boolean)
            Try
                Dim key As Microsoft.Win32.RegistryKey
                key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\HidePropPane", True)
                If key Is Nothing = False Then
                    key.SetValue("", value)
                    key.Close()
                Else
                    HidePropPane = value
                    CreateKeyRegistry()
                End If
            Catch ex As Exception

            End Try
            HidePropPane = value
        End Set
    End Property

    Public Property pShowHiddenTables() As Boolean
        Get
            Return ShowHiddenTables
        End Get
        Set(ByVal value As Boolean)
            ShowHiddenTables = value
        End Set
    End Property

    Public Property pChkFindMatchCase() As Boolean
        Get
            Return chkFindMatchCase
        End Get
        Set(ByVal value As Boolean)
            chkFindMatchCase = value
        End Set
    End Property

    Public Property pChkFindMatchWholeWord() As Boolean
        Get
            Return chkFindMatchWholeWord
        End Get
        Set(ByVal value As Boolean)
            chkFindMatchWholeWord = value
        End Set
    End Property

    Public Property pSQLEditorFormControls() As Control.ControlCollection
        Get
            Return SQLEditorFormControls
        End Get
        Set(ByVal value As Control.ControlCollection)
            SQLEditorFormControls = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the editor's text each time, so it reflects edits made in the editor; the
    ''' setter writes through to the editor.
    ''' </summary>
    Public Property pSQLString() As String
        Get
            SQLString = UserCtrlSQLEditor.EditCtrl.Text
            Return SQLString
        End Get
        Set(ByVal value As String)
            SQLString = value
            UserCtrlSQLEditor.EditCtrl.Text = SQLString
        End Set
    End Property

    Public Property pFindText() As String
        Get
            Return FindText
        End Get
        Set(ByVal value As String)
            FindText = value
        End Set
    End Property

    Public Property pFindForm() As frmFind
        Get
            Return FindForm
        End Get
        Set(ByVal value As frmFind)
            FindForm = value
        End Set
    End Property

    ''' <summary>
    ''' Raises EditCtrlTextChange only when x is True.
    ''' </summary>
    Public Sub FireEditCtrlTextChangeEvent(ByVal x As Boolean)
        If x = True Then
            RaiseEvent EditCtrlTextChange()
        End If
    End Sub

    Public Event EditCtrlTextChange()

    ''' <summary>
    ''' RefreshTreeNEW calls this after clearing the shared Query.
    ''' </summary>
    Public Sub QueryModeChange()

        RaiseEvent QueryModeTypeChange()

    End Sub

    Public Event QueryModeTypeChange()

    Public Sub ShowParamsEventChange()

        RaiseEvent ShowParamsChange()

    End Sub

    Public Event ShowParamsChange()

    ''' <summary>
    ''' GetVariablesFromRegistry calls this after reading HideCodePath.
    ''' </summary>
    Public Sub HideCodePathChangeEvent()

        RaiseEvent CodePathChange()

    End Sub

    Public Event CodePathChange()

    ''' <summary>
    ''' Locks the property list and the tree while RunSql works; EnableMainControls undoes it.
    ''' </summary>
    Private Sub DisableMainControls()
        Try
            UserCtrlPropertyList.Enabled = False
            UserCtrlFentenoListNEW.Enabled = False
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try
    End Sub

    Private Sub EnableMainControls()
        Try
            UserCtrlPropertyList.Enabled = True
            UserCtrlFentenoListNEW.Enabled = True
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                   "Datalink SQL")
        End Try
    End Sub

    Public Function GetAboutInfo() As String
        GetAboutInfo = poAgora.Culture.TransMes("@FENTENO") + " SQL" & vbNewLine & "Version Build: " & oAgora.System.AssemblyVersion()
    End Function

    ''' <summary>
    ''' Sets up a progress window with range 0 to RowCount, start value 1 and step 1. Because it
    ''' starts at 1, the bar reaches the maximum one step early, and PerformStep then stays at
    ''' Maximum.
    ''' </summary>
    Public Sub SetProgressBar(ByVal ProgressBar As frmProgress, ByVal statustxt As String, ByVal RowCount As Integer)
        ProgressBar.pbProgress.Minimum = 0
        ProgressBar.pbProgress.Maximum = RowCount
        ProgressBar.pbProgress.Value = 1
        ProgressBar.pbProgress.Step = 1
        ProgressBar.lblProgressStatus.Text = statustxt
    End Sub

    ''' <summary>
    ''' Opens a separate query window through late-bound COM objects, each created by its ProgID.
    ''' SampleStart starts it and logs on with the current engine user code, ShowQueryWindow shows
    ''' the window with the editor text, and then the COM engine is shut down and every object
    ''' released. Any exception, such as a ProgID that is not registered, shows a message and still
    ''' runs the shutdown and release.
    ''' </summary>
    Public Sub StartClassicQueryView()
        Try
            oClient = CreateObject("LsAgEg10.RenverexClient")
            oConfig = CreateObject("LsAgEg10.RenverexConfig")
            oConnection = CreateObject("LsAgEg10.RenverexConnection")
            oDebug = CreateObject("LsAgEg10.RenverexDebug")
            oDictionary = CreateObject("LsAgEg10.RenverexDictionary")
            oLang = CreateObject("LsAgEg10.RenverexLanguage")
            oLibrary = CreateObject("LsAgEg10.RenverexLibrary")
            oOptions = CreateObject("LsAgEg10.RenverexOptions")
            oParms = CreateObject("LsAgEg10.RenverexParms")
            oScript = CreateObject("LsAgEg10.RenverexScript")
            oServer = CreateObject("LsAgEg10.RenverexServer")
            oStatus = CreateObject("LsAgEg10.RenverexStatus")
            oSystem = CreateObject("LsAgEg10.RenverexSystem")
            oUser = CreateObject("LsAgEg10.RenverexUser")
            oReportPrdDate = CreateObject("LsAgEg10.RenverexReportPrdDat")
            oTreeHierarchy = CreateObject("LsAgEg10.RenverexTreeHierarchy")

            oAlchemy = CreateObject("LsAgALEg.RenverexAlchemy")
            oAlchemyField = CreateObject("LsAgALEg.RenverexAlchemyField")
            oAlchemyOutput = CreateObject("LsAgALEg.RenverexAlchemyOutput")
            oAlchemyTable = CreateObject("LsAgALEg.RenverexAlchemyTable")
            oAlchemyFilter = CreateObject("LsAgALEg.RenverexAlchemyFilter")
            oAlchemyTree = CreateObject("LsAgALEg.RenverexAlchemyTree")
            oAlchemyProduct = CreateObject("LsAgALEg.RenverexAlchemyProduct")
            oAlchemyControlTags = CreateObject("LsAgALEg.RenverexAlchemyControlTags")
            oAlchemyQueryHandler = CreateObject("LsAgALEg.RenverexAlchemyQueryHandler")
            oAlchemyWrapper = CreateObject("LsAgALEg.RenverexAlchemyWrapper")

            Call SampleStart(oAgora.Users.LogonUserCode, "")
            Call ShowQueryWindow()
            Call SampleShutdown()

            Call ClearObjects()
        Catch ex As Exception
            MsgBox("You do not have Vision 6 installed.", MsgBoxStyle.Exclamation, "Datalink SQL")
            Call SampleShutdown()
            Call ClearObjects()
        End Try
    End Sub

    ''' <summary>
    ''' Releases every COM reference, so nothing is held between calls of StartClassicQueryView.
    ''' </summary>
    Private Sub ClearObjects()

        Try
            oClient = Nothing
            oConfig = Nothing
            oConnection = Nothing
            oDebug = Nothing
            oDictionary = Nothing
            oLang = Nothing
            oLibrary = Nothing
            oOptions = Nothing
            oParms = Nothing
            oScript = Nothing
            oServer = Nothing
            oStatus = Nothing
            oSystem = Nothing
            oUser = Nothing
            oReportPrdDate = Nothing
            oTreeHierarchy = Nothing

            oAlchemy = Nothing
            oAlchemyField = Nothing
            oAlchemyOutput = Nothing
            oAlchemyTable = Nothing
            oAlchemyFilter = Nothing
            oAlchemyTree = Nothing
            oAlchemyProduct = Nothing
            oAlchemyControlTags = Nothing
            oAlchemyQueryHandler = Nothing
            oAlchemyWrapper = Nothing

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Late-bound COM objects that exist only during StartClassicQueryView; ClearObjects sets them
    ''' back to Nothing.
    ''' </summary>
    Private oClient As Object
    Private oConfig As Object
    Private oConnection As Object
    Private oDebug As Object
    Private oDictionary As Object
    Private oLang As Object
    Private oLibrary As Object
    Private oOptions As Object
    Private oParms As Object
    Private oScript As Object
    Private oServer As Object
    Private oStatus As Object
    Private oSystem As Object
    Private oUser As Object
    Private oReportPrdDate As Object
    Private oTreeHierarchy As Object
    Private oAlchemy As Object
    Private oAlchemyField As Object
    Private oAlchemyOutput As Object
    Private oAlchemyTable As Object
    Private oAlchemyFilter As Object
    Private oAlchemyTree As Object
    Private oAlchemyProduct As Object
    Private oAlchemyControlTags As Object
    Private oAlchemyQueryHandler As Object
    Private oAlchemyWrapper As Object

    ''' <summary>
    ''' Starts the COM system object and goes on only when that start returns 0. It then logs on,
    ''' silently with UserCode and Password or through the logon window, hands the objects to the
    ''' wrapper, and starts oAlchemy with a user logon. A non-zero start returns True at once. A
    ''' logon error, a logon window returning true, or a failed wrapper check also return True,
    ''' after SampleShutdown. StartClassicQueryView does not read the result.
    ''' </summary>
    Private Function SampleStart(ByVal UserCode As String, ByVal Password As String) As Boolean
        Dim Success As Boolean
        Dim AdditionalInfo As String
        Dim ErrNum As Integer

        Try
            If oSystem.Start("ENGINE_START_KEY", 2, False) = 0 Then
                SampleStart = False
            Else
                SampleStart = True
                Exit Function
            End If

            If UserCode <> "" Then
                AdditionalInfo = ""

                ErrNum = oUser.LogonSilient(UserCode, Password, 1, True, False, False, AdditionalInfo)
                If ErrNum <> 0 Then
                    SampleStart = True
                    SampleShutdown()
                    Exit Function
                End If
            Else
                If oUser.Window("", "") Then
                    SampleStart = True
                    SampleShutdown()
                    Exit Function
                End If
            End If

            If SamplePassClasses() = True Then
                SampleStart = True
                SampleShutdown()
                Exit Function
            End If

            Call oAlchemy.Start()
            Call oAlchemy.UserLogon(True)

        Catch ex As Exception

            MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        End Try
    End Function

    ''' <summary>
    ''' Hands each COM object to oAlchemyWrapper and returns its ClassSetCheckFailed value;
    ''' SampleStart stops when that is True. An exception shows its text and returns False.
    ''' </summary>
    Private Function SamplePassClasses() As Boolean
        Dim Success As Boolean

        Try

            With oAlchemyWrapper
                Call .ClassSetoClient(oClient)
                Call .ClassSetoConfig(oConfig)
                Call .ClassSetoConnection(oConnection)
                Call .ClassSetoDebug(oDebug)
                Call .ClassSetoDictionary(oDictionary)
                Call .ClassSetoLang(oLang)
                Call .ClassSetoLibrary(oLibrary)
                Call .ClassSetoOptions(oOptions)
                Call .ClassSetoParms(oParms)
                Call .ClassSetoScript(oScript)
                Call .ClassSetoServer(oServer)
                Call .ClassSetoStatus(oStatus)
                Call .ClassSetoSystem(oSystem)
                Call .ClassSetoUser(oUser)
                Call .ClassSetoReportPrdDate(oReportPrdDate)
                Call .ClassSetTreeHierarchy(oTreeHierarchy)

                Success = .ClassSetCheckFailed
            End With
        Catch ex As Exception

            MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        End Try

        Return Success
    End Function

    ''' <summary>
    ''' Stops oAlchemy and then the system object. Errors are ignored, which lets
    ''' StartClassicQueryView call this also after a failed start.
    ''' </summary>
    Private Sub SampleShutdown()
        Try

            Call oAlchemy.ShutDown()
            Call oSystem.ShutDown(2)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Passes the editor text to oAlchemy.WindowQuery. A return of 0 replaces the editor text with
    ''' S as it stands after the call.
    ''' </summary>
    Private Sub ShowQueryWindow()
        Dim S As String
        Dim ret As Integer
        Dim Temp As String

        Try

            S = ""
            S = UserCtrlSQLEditor.EditCtrlGetText()
            ret = oAlchemy.WindowQuery(S)
            If ret = 0 Then
                UserCtrlSQLEditor.EditCtrlClearText()
                UserCtrlSQLEditor.EditCtrlSetText(S)
            End If

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    ''' <summary>
    ''' Switches every caption between the plain Description and the Description2 form that carries
    ''' codes, following HideCodePath, without reloading. Each top-level node must carry a
    ''' clsNodeProperties Tag, and nodes whose Description is Nothing keep their text. Example: a
    ''' table with Description "Sales" and Description2 "ST / Sales" shows "Sales" when HideCodePath
    ''' is True.
    ''' </summary>
    Public Sub ChangeTreeCodePath()
        Application.UseWaitCursor = True
        Application.DoEvents()
        Dim productNode As TreeNode
        Dim PropList As New clsNodeProperties
        Dim ctr As Integer
        For Each productNode In UserCtrlFentenoListNEW.tvFentenoListNew.Nodes
            PropList = productNode.Tag
            If HideCodePath = True Then
                If PropList.Description Is Nothing = False Then
                    productNode.Text = PropList.Description
                End If
            Else
                If PropList.Description Is Nothing = False Then
                    productNode.Text = PropList.Description2
                End If
            End If
            If productNode.Nodes.Count > 0 Then
                ChangeTreeCodePath2(productNode.Nodes)
            End If
        Next

        Application.UseWaitCursor = False
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Recursive step for the lower levels. An untagged node, such as a "..." placeholder, is
    ''' skipped together with its subtree. Always returns True.
    ''' </summary>
    Private Function ChangeTreeCodePath2(ByVal TreeCollection As System.Windows.Forms.TreeNodeCollection) As Boolean
        Dim treenode As New TreeNode
        Dim nodeprop As New clsNodeProperties
        For Each treenode In TreeCollection
            If treenode.Tag Is Nothing = False Then
                nodeprop = treenode.Tag
                If HideCodePath = True Then
                    If nodeprop.Description Is Nothing = False Then
                        treenode.Text = nodeprop.Description
                    End If
                Else
                    If nodeprop.Description Is Nothing = False Then
                        treenode.Text = nodeprop.Description2
                    End If
                End If
                If treenode.Nodes.Count > 0 Then
                    ChangeTreeCodePath2(treenode.Nodes)
                End If
            End If
        Next
        ChangeTreeCodePath2 = True
    End Function

    ''' <summary>
    ''' Reads the three display flags from the default values of their subkeys under the current
    ''' user. A missing subkey or an empty value leaves the flag False; any other value is converted
    ''' to Boolean. It then raises CodePathChange and ShowParamsChange. Errors are ignored and leave
    ''' the flags as they were.
    ''' </summary>
    Private Sub GetVariablesFromRegistry()
        Try
            Dim codepath, showparams, hidepane As Microsoft.Win32.RegistryKey
            Dim alriVikql As Microsoft.Win32.RegistryKey
            alriVikql = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL", False)
            codepath = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\HideCodePath", True)
            hidepane = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\HidePropPane", True)
            showparams = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\ShowParameters", True)

            If codepath Is Nothing = False Then
                HideCodePath = IIf(codepath.GetValue("") = "", False, codepath.GetValue(""))
            End If
            HideCodePathChangeEvent()
            If hidepane Is Nothing = False Then
                HidePropPane = IIf(hidepane.GetValue("") = "", False, hidepane.GetValue(""))
            End If
            If showparams Is Nothing = False Then
                ShowParameters = IIf(showparams.GetValue("") = "", False, showparams.GetValue(""))
            End If
            If alriVikql Is Nothing = False Then alriVikql.Close()
            If codepath Is Nothing = False Then codepath.Close()
            If hidepane Is Nothing = False Then hidepane.Close()
            If showparams Is Nothing = False Then showparams.Close()
            ShowParamsEventChange()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the settings key and each missing flag subkey, writing the current field value only
    ''' into a subkey it just created, so existing subkeys keep their values. When no Font subkey
    ''' exists, it creates one with size 8, an empty family and style 0. Errors are ignored.
    ''' </summary>
    Private Sub CreateKeyRegistry()
        Try
            Dim alriVikql As Microsoft.Win32.RegistryKey
            Dim hidepane As Microsoft.Win32.RegistryKey
            Dim showparams As Microsoft.Win32.RegistryKey
            Dim key, font As Microsoft.Win32.RegistryKey
            alriVikql = My.Computer.Registry.CurrentUser.CreateSubKey("Software\Vision\FentenoSQL")
            hidepane = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\HideCodePath", True)
            If hidepane Is Nothing Then
                alriVikql.CreateSubKey("HideCodePath")
                hidepane = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\HideCodePath", True)
                hidepane.SetValue("", HideCodePath)
            End If
            showparams = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\HidePropPane", True)
            If showparams Is Nothing Then
                alriVikql.CreateSubKey("HidePropPane")
                showparams = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\HidePropPane", True)
                showparams.SetValue("", HidePropPane)
            End If
            showparams = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\ShowParameters", True)
            If showparams Is Nothing Then
                alriVikql.CreateSubKey("ShowParameters")
                showparams = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\ShowParameters", True)
                showparams.SetValue("", ShowParameters)
            End If
            font = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\Font", True)
            If font Is Nothing Then
                font = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL", True)
                font.CreateSubKey("Font")
                font.Close()
                font = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Vision\FentenoSQL\Font", True)
                font.SetValue("size", "8")
                font.SetValue("family", "")
                font.SetValue("style", "0")
            End If
            alriVikql.Close()
            If hidepane Is Nothing = False Then hidepane.Close()
            If showparams Is Nothing = False Then showparams.Close()
            If font Is Nothing = False Then font.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Function CheckSessionStateIsKilled() As Boolean

    End Function

End Class

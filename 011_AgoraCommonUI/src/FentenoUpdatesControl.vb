Imports System.IO
Imports Agora.Engine
Imports AGORA.Gateway

Public Class FentenoUpdatesControl

    ' ---------------------------------------------------------------
    Private _Agora As Gateway.csAgora                                       ' Parent object
    Private _InstallList As csDtoProductDirectoryList               ' Current (installed directory)
    Private _UpdateList As csDtoProductDirectoryList                ' Updates (e.g. http://directory of components used for updating)
    Private _UpdateSource As String = ""                            ' Save server name to find resource
    ' ---------------------------------------------------------------
    ''' <summary>
    ''' Public Interface
    ''' </summary>
    ''' <param name="Agora">Gateway Object (parent)</param>
    ''' <remarks></remarks>
    Public Sub Initialize(ByRef Agora As Gateway.csAgora)
        _Agora = Agora

    End Sub

    ''' <summary>
    ''' Display installing alrivik in a listbox
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisplayInstalledAlrivik()
        Dim Folders() As String = {""}

        Try
            '  --------
            '  Initialize
            Me.cmDownloadUpdates.Enabled = False
            Me.pcBusy.Visible = False

            '  --------
            '  Display directory of installed components
            Me.ImgProducts.Images.Clear()                                    ' Erase all image items
            Me.lvProducts.Clear()
            Me.lvProducts.Items.Clear()
            Me.lvProducts.SmallImageList = Me.ImgProducts                    ' Create small images workspace
            Me.lvProducts.View = View.Details
            Me.lvProducts.CheckBoxes = False
            Me.lvProducts.Columns.Add(_Agora.Culture.TransMes("@DESCRIPTION"), 300, HorizontalAlignment.Left)
            Me.lvProducts.Columns.Add(_Agora.Culture.TransMes("@VERSION"), 100, HorizontalAlignment.Left)
            Me.lvProducts.Columns.Add(_Agora.Culture.TransMes("@DATE"), 150, HorizontalAlignment.Left)
            Me.lvProducts.Columns.Add(_Agora.Culture.TransMes("@AUTHOR"), 100, HorizontalAlignment.Left)
            Me.lvProducts.Columns.Add(_Agora.Culture.TransMes("@FENTENO_CODE"), 80, HorizontalAlignment.Left)

            ' ---------
            ' Get a list of alrivik in the current directory
            _InstallList = _Agora.Fenteno.Product.DirectoryListGet(Folders)

            '  -------
            ' Add each item into the listview
            For I1 As Integer = 0 To _InstallList.Item.Length - 1
                With _InstallList.Item(I1)
                    Dim Item As ListViewItem
                    Dim Image As Image
                    '  ------
                    '  Add the item and its details
                    Item = Me.lvProducts.Items.Add(.Description)
                    Item.Checked = False

                    Item.SubItems.Add(.Version)
                    Item.SubItems.Add(.BuildDate)
                    Item.SubItems.Add(.Author)
                    Item.SubItems.Add(.Code)

                    '  ------
                    '  Get image that is to be displayed
                    If Not .Branding.IconSmall Is Nothing Then
                        Image = Global.System.Drawing.Image.FromStream(New MemoryStream(.Branding.IconSmall))
                        Me.ImgProducts.Images.Add(Image)
                        Item.ImageIndex = Me.ImgProducts.Images.Count - 1
                    End If
                End With
            Next

        Catch generatedExceptionName As Exception
            MsgBox(_Agora.Culture.TransMes("@ERROR%", generatedExceptionName.Message), MsgBoxStyle.Exclamation, _Agora.Culture.TransMes("@FENTENO_UPGRAD"))
        End Try
    End Sub

    Private Sub ucFentenoUpdates_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Me.cbUpdateServers.Items.Add("http://updates.example/Agora.WS/Alrivik.asmx")
        Me.cbUpdateServers.Items.Add("http://localhost/Agora.WS/Alrivik.asmx")
        Me.cbUpdateServers.Text = "http://updates.example/Agora.WS/Alrivik.asmx"
        ' appSetting FentenoUpdateServer of the host program points the updates at its own service.
        Dim updateServer As String = System.Configuration.ConfigurationManager.AppSettings("FentenoUpdateServer")
        If updateServer <> "" Then
            Me.cbUpdateServers.Items.Insert(0, updateServer)
            Me.cbUpdateServers.Text = updateServer
        End If
        Me.pbProgress.Visible = False
    End Sub

    Private Sub cmCheckForUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmCheckForUpdates.Click
        Dim Updates() As String = {""}
        Dim AnUpdateIsAvailable As Boolean = False
        Dim PrereleaseAllowed As Boolean
        Try
            '  --------
            '  Initialize
            Me.cmDownloadUpdates.Enabled = False
            Me.pcBusy.Visible = True
            Me.pcBusy.Refresh()
            Cursor.Current = Cursors.WaitCursor

            ' -------------
            '  Compare the listobox list with the updates
            Me.ImgUpdates.Images.Clear()                                    ' Erase all image items
            Me.lvUpdates.Clear()
            Me.lvUpdates.Items.Clear()
            Me.lvUpdates.SmallImageList = Me.ImgUpdates                    ' Create small images workspace
            Me.lvUpdates.View = View.Details
            Me.lvUpdates.CheckBoxes = True
            Me.lvUpdates.Columns.Add(_Agora.Culture.TransMes("@DESCRIPTION"), 200, HorizontalAlignment.Left)
            Me.lvUpdates.Columns.Add(_Agora.Culture.TransMes("@STATUS"), 100, HorizontalAlignment.Left)
            Me.lvUpdates.Columns.Add(_Agora.Culture.TransMes("@VERSION"), 100, HorizontalAlignment.Left)
            Me.lvUpdates.Columns.Add(_Agora.Culture.TransMes("@DATE"), 150, HorizontalAlignment.Left)
            Me.lvUpdates.Columns.Add(_Agora.Culture.TransMes("@AUTHOR"), 100, HorizontalAlignment.Left)
            Me.lvUpdates.Columns.Add(_Agora.Culture.TransMes("@FENTENO_CODE"), 80, HorizontalAlignment.Left)
            ' -------------
            ' Let the window refresh

            Application.DoEvents()
            ' -------------
            '  Get the name of the update server
            Updates(0) = Trim(Me.cbUpdateServers.Text)
            ' -------------
            '  Return if inappropriate response to errors
            If Updates(0) = "" Then
                Beep()
                Return
            End If
            _UpdateSource = Updates(0)

            ' ----------
            '  Get the components from an Update directory
            If Updates(0).ToLower Like "http:*".ToLower OrElse Updates(0).ToLower Like "https:*".ToLower Then
                Dim Path() As String = {"Public"}

                _UpdateList = _Agora.Fenteno.Product.DirectoryListGet(Path, Updates(0))
            Else
                _UpdateList = _Agora.Fenteno.Product.DirectoryListGet(Updates)                              ' Local directory
            End If
            ' ------------
            '  Compare Updates with installed components
            _Agora.Fenteno.Product.DirectoryComparison(_InstallList, _UpdateList)

            Dim strUpdated As String = _Agora.Culture.TransMes("@UPDATED")
            Dim strNew As String = ""
            '  -----------
            ' List all items with status updated first

            If _UpdateList Is Nothing Then Return
            If _UpdateList.Item Is Nothing Then Return
            For I1 As Integer = 0 To _UpdateList.Item.Length - 1
                Select Case _UpdateList.Item(I1).Compare
                    Case csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.eUpdate
                        AnUpdateIsAvailable = True

                        ' ------------
                        ' Pre-release versions (beta, alpha, RC) are not checked by default
                        PrereleaseAllowed = True
                        Select Case True
                            Case InStr(_UpdateList.Item(I1).Version.ToLower, "beta".ToLower) <> 0
                                PrereleaseAllowed = False
                            Case InStr(_UpdateList.Item(I1).Version.ToLower, "alpha".ToLower) <> 0
                                PrereleaseAllowed = False
                            Case InStr(_UpdateList.Item(I1).Version.ToLower, "RC".ToLower) <> 0
                                PrereleaseAllowed = False
                            Case Else
                                PrereleaseAllowed = True
                        End Select
                        AddUpdateItem(strUpdated, PrereleaseAllowed, _UpdateList.Item(I1), I1)
                End Select
            Next


            ' -----------
            ' List all items that are new
            For I1 As Integer = 0 To _UpdateList.Item.Length - 1
                Select Case _UpdateList.Item(I1).Compare
                    Case csDtoProductDirectoryItem.LS_ALCHEMY_PRODUCT_DIR_COMPARE.eNew
                        AddUpdateItem(strNew, False, _UpdateList.Item(I1), I1)
                End Select

            Next
            '  Download is only possible when an update is available
            Me.cmDownloadUpdates.Enabled = AnUpdateIsAvailable
            Cursor.Current = Cursors.Default

        Catch generatedExceptionName As Exception
            pcBusy.Visible = False
            Cursor.Current = Cursors.Default
            MsgBox(_Agora.Culture.TransMes("@CNCT_COULD_NOT") & vbLf & Updates(0) & vbLf & Mid(generatedExceptionName.Message, 1, 500), MsgBoxStyle.Information, _Agora.Culture.TransMes("@FENTENO_UPGRAD"))
        Finally
            pcBusy.Visible = False
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Add an item into the updates listview. Items that are PRE-RELEASE (e.g. RC, Beta or alpha) are added unchecked.
    ''' </summary>
    ''' <param name="Status"></param>
    ''' <param name="Checked"></param>
    ''' <param name="Item"></param>
    ''' <param name="Index"></param>
    ''' <remarks></remarks>
    Private Sub AddUpdateItem(ByVal Status As String, ByVal Checked As Boolean, ByVal Item As csDtoProductDirectoryItem, ByVal Index As Integer)

        Try
            With Item

                ' ---------
                ' Show the component in the list box
                Dim MyItem As ListViewItem
                MyItem = Me.lvUpdates.Items.Add(.Description)
                MyItem.Checked = Checked


                MyItem.SubItems.Add(Status)
                MyItem.SubItems.Add(.Version)
                MyItem.SubItems.Add(.BuildDate)
                MyItem.SubItems.Add(.Author)
                MyItem.SubItems.Add(.Code)

                MyItem.Tag = Index
                '  --------------
                '  Get update item Image
                If Not .Branding.IconSmall Is Nothing Then
                    Dim Image As Image
                    Image = Global.System.Drawing.Image.FromStream(New MemoryStream(.Branding.IconSmall))
                    Me.ImgUpdates.Images.Add(Image)
                    MyItem.ImageIndex = Me.ImgUpdates.Images.Count - 1
                End If

            End With
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cmBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmBrowse.Click
        Try

            With Me.FolderBrowserDialog1
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    cbUpdateServers.Text = .SelectedPath
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cbUpdateServers_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbUpdateServers.TextChanged
        Me.cmCheckForUpdates.Enabled = Not (Trim(Me.cbUpdateServers.Text) = "")
    End Sub

    ''' <summary>
    ''' Sub download updates if any single components is check
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmDownloadUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmDownloadUpdates.Click

        Try

            '  -----------------------------
            '  Get all listview items that are checked
            Dim IsCancelled, HasFailed As Boolean
            Dim ItemsCheckedCnt, ItemsCompletedCnt As Integer
            Dim Source1() As String = {_UpdateSource}
            IsCancelled = False
            If _UpdateSource = "" Then                              '  Do not have a source directory
                Beep()
                Return
            End If


            '  ------
            '  Get checked items and count them
            ItemsCheckedCnt = 0
            For Each li As ListViewItem In Me.lvUpdates.Items
                If li.Checked Then ItemsCheckedCnt += 1

            Next
            If ItemsCheckedCnt = 0 Then
                MsgBox(_Agora.Culture.TransMes("@ITEM_NONE"), MsgBoxStyle.Information, _Agora.Culture.TransMes("@FENTENO_UPGRAD"))
                Return
            End If

            ' ------------
            ' Display busy picture
            Me.pcBusy.Visible = True
            Me.cmDownloadUpdates.Enabled = False

            Me.cmCheckForUpdates.Enabled = False

            Me.cmBrowse.Enabled = False

            Me.pbProgress.Visible = True
            pbProgress.Maximum = ItemsCheckedCnt * 3
            pbProgress.Minimum = 1
            pbProgress.Value = 1

            Cursor.Current = Cursors.WaitCursor
            ' ------------
            ' Let the window refresh
            Application.DoEvents()

            ' ------------
            ' Get each component that is checked for download, retrieve 
            ' and download it
            Dim ItemIndex As Integer
            ItemsCompletedCnt = 0
            For Each li As ListViewItem In Me.lvUpdates.Items

                If li.Checked Then                                       ' Download this item
                    ItemsCompletedCnt += 1                               ' Increment progress bar
                    pbProgress.Value = ItemsCompletedCnt

                    ' --------------
                    ' Change color of listview item to indicate download progress
                    li.BackColor = Color.LightSteelBlue
                    Cursor.Current = Cursors.WaitCursor

                    ' --------------
                    ' Let the window refresh
                    Application.DoEvents()
                    ItemIndex = li.Tag
                    ' ---------------
                    ' Download the zip file, put it into memory, unzip it.
                    Try
                        '  --------------
                        '   Web downloads come here an HTTP mechanism
                        If Source1(0).ToLower Like "http:*".ToLower OrElse Source1(0).ToLower Like "https:*".ToLower Then
                            If _Agora.Fenteno.Product.DirectoryImageGet(_UpdateList.Item(ItemIndex), Source1(0)) = False Then
                                '  --------
                                '  Could not find the download, however have HTTP source
                                li.BackColor = Color.LightSalmon            ' Hide Download Done Indication
                                HasFailed = True
                                Application.DoEvents()                          '   If windows refeshes then this will lock up
                                Continue For
                            End If

                        Else
                            _Agora.Fenteno.Product.DirectoryImageGet(_UpdateList.Item(ItemIndex))
                        End If


                        ' ------------
                        ' Change color of listview item to indicate end of download progress
                        ItemsCompletedCnt += 1                               ' Increment progress bar
                        pbProgress.Value = ItemsCompletedCnt
                        Cursor.Current = Cursors.WaitCursor
                        ' ------------
                        ' Let the window refresh
                        Application.DoEvents()
                        li.BackColor = Color.LightGreen
                        '  --------------
                        '  Write the component to the fentenoore, fenteno
                        If (_Agora.Fenteno.Product.DirectoryImageSet(_UpdateList.Item(ItemIndex))) = False Then
                            li.BackColor = Color.LightSalmon  ' Hide Download Done Indication
                            HasFailed = True
                        End If
                        ItemsCompletedCnt += 1
                        pbProgress.Value = ItemsCompletedCnt
                        Cursor.Current = Cursors.WaitCursor
                        ' ------------
                        ' Let the window refresh
                        Application.DoEvents()
                        _UpdateList.Item(ItemIndex).ZippedDirectoryImage = Nothing

                    Catch ex As Exception
                        li.ForeColor = Color.DarkRed
                        HasFailed = True
                        Beep()

                        If MsgBox(_Agora.Culture.TransMes("@ERROR%", ex.Message) & vbLf & _
                                  _Agora.Culture.TransMes("@CONTINUE_WISH?"), _
                                  MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                                  _Agora.Culture.TransMes("@FENTENO_UPGRAD")) <> MsgBoxResult.Yes Then
                            IsCancelled = True
                            Exit For

                        End If
                    End Try
                End If
            Next                                                                            ' For each item in updates

            ' ------------
            ' Progress closing completed
            pbProgress.Value = pbProgress.Maximum


            ' -------------
            ' Refresh the list of current downloads
            DisplayInstalledAlrivik()

            ' ------------
            ' Hide the busy picture
            Me.pcBusy.Visible = False
            Cursor.Current = Cursors.Default

            ' ------------
            ' Let the window refresh
            Application.DoEvents()

            If IsCancelled = False AndAlso HasFailed = False Then
                MsgBox(_Agora.Culture.TransMes("@INSTALL_OK"), MsgBoxStyle.Information, _Agora.Culture.TransMes("@FENTENO_UPGRAD"))
            End If


        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox(_Agora.Culture.TransMes("@ERROR%", ex.Message), MsgBoxStyle.Exclamation, _Agora.Culture.TransMes("@FENTENO_UPGRAD"))
        Finally

            Cursor.Current = Cursors.Default
            pbProgress.Visible = False
            Me.pcBusy.Visible = False

            Me.cmCheckForUpdates.Enabled = True
            Me.cmBrowse.Enabled = True
        End Try
    End Sub

    Private Sub lvUpdates_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvUpdates.ItemChecked
        Try
            Me.cmDownloadUpdates.Enabled = False
            For Each li As ListViewItem In Me.lvUpdates.Items
                If li.Checked Then
                    Me.cmDownloadUpdates.Enabled = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class

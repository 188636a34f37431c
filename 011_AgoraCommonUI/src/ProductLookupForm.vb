''' <summary>
''' A modal window that lists products in a details view and reports the user's choice back through
''' the interfaces given to SetInterface. SetInterface must be called before the form is shown,
''' because Load calls GetDetails on it to fill the list and then translates the form through the
''' translation interface. Each row's Tag holds the product code: OK passes it to SetProduct and
''' Help passes it to Help. The form closes only through the interface's CloseForm. Clicking a
''' column header flips the sort order.
''' </summary>
Public Class ProductLookupForm

    '--------------------------------------------------------------------------------------
    'Form-level variables
    '--------------------------------------------------------------------------------------
    Dim _Interface As inProductListInterface
    ''' <summary>
    ''' Both fields are set by SetInterface and are used from Load onward.
    ''' </summary>
    Dim _TransInterface As Agora.Common.UI.Base.ITranslateInterface

    '--------------------------------------------------------------------------------------
    'Initialise
    '--------------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    '--------------------------------------------------------------------------------------
    Sub SetInterface(ByRef pInterface As inProductListInterface, ByRef pTransInterface As Agora.Common.UI.Base.ITranslateInterface)
        ' This must run before ShowDialog, because Load dereferences both fields.
        _Interface = pInterface
        _TransInterface = pTransInterface
    End Sub

    '--------------------------------------------------------------------------------------
    'Load the form
    '--------------------------------------------------------------------------------------
    Private Sub fmProductList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '----------------------------------------------------------------------------------
        'Add each of the products to the list...in no particular order
        '----------------------------------------------------------------------------------
        Dim p As csProductLookupDetails = _Interface.GetDetails
        Dim lv As ListViewItem
        Dim PItem As csProductLookupDetailsItem
        Dim img As Image

        '----------------------------------------------------------------------------------
        Try

            '1
            ImgProducts.Images.Clear()
            lvProducts.Clear()

            '2
            lvProducts.SmallImageList = ImgProducts
            lvProducts.View = View.Details
            ' The '@' captions are language keys, left for the TranslateWindowsForm call at the
            ' end of Load.
            lvProducts.Columns.Add("@DESCRIPTION", 300, HorizontalAlignment.Left)
            lvProducts.Columns.Add("@VERSION", 200, HorizontalAlignment.Left)
            lvProducts.FullRowSelect = True

            '3
            For i As Integer = 0 To UBound(p.Products.Item)             'Loop around each product

                '----------------------------------------------------------------------------------
                'Next product...
                '----------------------------------------------------------------------------------
                PItem = p.Products.Item(i)

                '1
                lv = lvProducts.Items.Add(PItem.Description)
                lv.SubItems.Add(PItem.Version)
                ' Tag carries the product code that OK and Help hand back to the interface.
                lv.Tag = PItem.Code

                '2...If the product has an icon...
                If Not (PItem.IconSmall Is Nothing) Then

                    'Add image
                    img = Image.FromStream(New System.IO.MemoryStream(PItem.IconSmall))
                    ImgProducts.Images.Add(img)

                    'Assign the image
                    lv.ImageIndex = ImgProducts.Images.Count - 1

                End If

                '3
                If (PItem.Code = p.DefaultProductCode) Then
                    ' Only the item whose Code equals DefaultProductCode is selected.
                    lv.Selected = True
                End If

                '4
                PItem = Nothing
            Next

            '4
            _TransInterface.TranslateWindowsForm(Me)


        Catch ex As Exception
            ' Any error while building the list is reported in a message box with the form and
            ' method names. The form stays open with whatever rows were already added.
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------
    'Help
    '--------------------------------------------------------------------------------------
    Private Sub cmHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmHelp.Click
        Try
            ' Without a selection, Help does nothing.
            If lvProducts.SelectedItems.Count < 1 Then Exit Sub
            _Interface.Help(lvProducts.SelectedItems(0).Tag)            'Help

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------
    'OK
    '--------------------------------------------------------------------------------------
    Private Sub cmOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmOK.Click
        ' With no selection, OK is ignored.
        If lvProducts.SelectedItems.Count < 1 Then Exit Sub

        Try

            '1
            If (lvProducts.SelectedItems Is Nothing) Then Exit Sub

            '2...
            If _Interface.SetProduct(lvProducts.SelectedItems(0).Tag) Then     'Set the product
                ' The form closes only when SetProduct accepts the code; otherwise it stays open
                ' for another choice.
                _Interface.CloseForm()                                         'Close the form 
            End If

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------
    'Cancel
    '--------------------------------------------------------------------------------------
    Private Sub cmCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmCancel.Click
        ' Closes without calling SetProduct, so the lookup's _Cancelled stays True and Show
        ' returns False.
        _Interface.CloseForm()                                         'Close the form
    End Sub

    '--------------------------------------------------------------------------------------
    'Sort the list view 
    '--------------------------------------------------------------------------------------
    Private Sub lvProducts_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvProducts.ColumnClick

        Try
            ' Each click flips the order between ascending and descending. e.Column is not used,
            ' so a click on any header only flips the order.
            Select Case lvProducts.Sorting
                Case Windows.Forms.SortOrder.Ascending
                    lvProducts.Sorting = Windows.Forms.SortOrder.Descending
                Case Else
                    lvProducts.Sorting = Windows.Forms.SortOrder.Ascending
            End Select

            lvProducts.Sort()
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

End Class

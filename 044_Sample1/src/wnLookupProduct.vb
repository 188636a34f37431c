' A product picker dialog that, on load, fetches the product list for the current session and
' fills a details-view list with code, description and version columns, plus a small icon where
' one is supplied. OK copies the selected row's code and description into public fields and clears
' Cancelled, while Cancel leaves it True; callers read these fields after the dialog closes.
Namespace Sample1
Public Class wnLookupProduct

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Starts True and is set True again on load, so any close other than OK with a selection
    ''' reports cancellation.
    ''' </summary>
    Public Cancelled As Boolean = True
    Public ProductCode As String = ""
    Public ProductDescription As String = ""

    Private Sub wnLookupProduct_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cancelled = True
        Dim DtoProductList As Agora.WS.csDtoProductList
        Dim img As Image
        Try
            DtoProductList = Fenteno.ProductListGet(SessionID)
            ilProducts.Images.Clear()
            lvProducts.SmallImageList = ilProducts
            lvProducts.Clear()
            lvProducts.View = View.Details
            'Add Column Headers
            lvProducts.Columns.Add("Code", 80, HorizontalAlignment.Left)
            lvProducts.Columns.Add("Description", 150, HorizontalAlignment.Left)
            lvProducts.Columns.Add("Version", 80, HorizontalAlignment.Left)
            Dim i As Integer
            ' An empty Item array gives UBound -1, so no rows are added.
            For i = 0 To UBound(DtoProductList.Item)
                'Create Item 
                Dim lsi As ListViewItem
                lsi = lvProducts.Items.Add(DtoProductList.Item(i).Code)
                lsi.SubItems.Add(DtoProductList.Item(i).Description)
                lsi.SubItems.Add(DtoProductList.Item(i).Version)
                ' The code is kept in Tag so OK can read it back independently of the column text.
                lsi.Tag = DtoProductList.Item(i).Code
                'Create Image
                If Not DtoProductList.Item(i).Branding.IconSmall Is Nothing Then
                    img = Drawing.Image.FromStream(New System.IO.MemoryStream(DtoProductList.Item(i).Branding.IconSmall))
                    ilProducts.Images.Add(img)
                    ' Icons are appended in order, so the newest sits at Count - 1; for example,
                    ' the third icon added gets index 2.
                    lsi.ImageIndex = ilProducts.Images.Count - 1
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub cmCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmCancel.Click
        Me.Close()
    End Sub

    Private Sub cmOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmOK.Click
        ' With nothing selected, OK does nothing and the dialog stays open.
        If lvProducts.SelectedItems.Count < 1 Then Exit Sub
        ProductCode = lvProducts.SelectedItems(0).Tag.ToString
        ' SubItems(0) holds the code text, so index 1 is the Description column.
        ProductDescription = lvProducts.SelectedItems(0).SubItems(1).Text
        Cancelled = False
        Me.Close()
    End Sub

End Class
End Namespace

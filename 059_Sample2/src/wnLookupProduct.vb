' Shows a lookup list of products fetched from the engine, one row per product with code,
' description, version and an optional small icon. After the form closes, the caller reads
' Cancelled, ProductCode and ProductDescription. OK copies the selected row's code and description
' and clears Cancelled. Cancel, or any other close, leaves Cancelled True.
Namespace Sample2
Partial Public Class wnLookupProduct

    Public Cancelled As Boolean = True
    Public ProductCode As String = ""
    Public ProductDescription As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub wnLookupProduct_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oProducts As Agora.Engine.csDtoProductList
        Dim iIndex As Short
        Dim oImage As Image
        Dim oItem As ListViewItem

        ' Reset on each load so that a reused form reports a cancel unless OK succeeds again.
        Me.Cancelled = True

        Try
            'Retrieve the products
            oProducts = mdSample.oAgora.Fenteno.Product.ListGet(True)

            'Initialize the list
            Me.ImageList1.Images.Clear()
            Me.lvProducts.SmallImageList = Me.ImageList1
            ' ListView.Clear removes the columns as well as the items, so the columns are added
            ' again below.
            Me.lvProducts.Clear()

            Me.lvProducts.View = View.Details
            Me.lvProducts.Columns.Add("Code", 80, HorizontalAlignment.Left)
            Me.lvProducts.Columns.Add("Description", 150, HorizontalAlignment.Left)
            Me.lvProducts.Columns.Add("Version", 80, HorizontalAlignment.Left)

            'Fill the list
            For iIndex = 0 To CShort(UBound(oProducts.Item))
                oItem = Me.lvProducts.Items.Add(oProducts.Item(iIndex).Code)
                oItem.SubItems.Add(oProducts.Item(iIndex).Description)
                oItem.SubItems.Add(oProducts.Item(iIndex).Version)
                oItem.Tag = oProducts.Item(iIndex).Code
                ' Only products with icon bytes get an image, and each image takes the newest
                ' index: the third icon added gets index 2.
                If oProducts.Item(iIndex).Branding.IconSmall Is Nothing = False Then
                    oImage = Image.FromStream(New System.IO.MemoryStream(oProducts.Item(iIndex).Branding.IconSmall))
                    Me.ImageList1.Images.Add(oImage)
                    oItem.ImageIndex = Me.ImageList1.Images.Count - 1
                End If
            Next

        Catch ex As Exception
            ' Any failure while fetching or decoding shows only the message and keeps the rows
            ' already added.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub cmCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmCancel.Click
        Me.Close()
    End Sub

    Private Sub cmOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmOK.Click
        ' With no selection, OK does nothing and the form stays open.
        If Me.lvProducts.SelectedItems.Count < 1 Then Exit Sub
        Me.ProductCode = CStr(Me.lvProducts.SelectedItems(0).Tag)
        ' SubItems(1) is the Description column, because SubItems(0) holds the item's own code
        ' text.
        Me.ProductDescription = Me.lvProducts.SelectedItems(0).SubItems(1).Text
        Me.Cancelled = False
        Me.Close()
    End Sub
End Class
End Namespace

Partial Public Class frmSystem

    ''' <summary>
    ''' Hosts the Icons image list exposed through SystemIcons.ImageList.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class

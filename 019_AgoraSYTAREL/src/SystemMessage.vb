''' <summary>
''' Shows the current system message for one connection and re-reads it every five seconds, closing
''' itself once the message comes back empty. Load runs InitialiseForm, which starts the timer, and
''' then Synchronise, which sets the title and first message. Closing is refused unless
''' _IsCloseAllowed has been set by the cancel button or by an empty message.
''' </summary>
Public Class SystemMessage
	Private _ConnectionIndex As Integer
    Public IsCancelled As Boolean
    Private WithEvents myTimer As System.Timers.Timer
    ''' <summary>
    ''' Checked in the Closing handler; it is set only just before the form closes itself, so any
    ''' other close, such as the window's close box, is cancelled.
    ''' </summary>
    Private _IsCloseAllowed As Boolean
	
	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Connection = SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property
	
	Public Sub New(ByVal ConnectionIndex As Integer)
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		_ConnectionIndex = ConnectionIndex
		
	End Sub
	
	Private Sub InitialiseForm()

		With SytarelMain.oAgora
			.FormTranslate(Me)
		End With

        IsCancelled = False
        myTimer = New System.Timers.Timer
        ' Raises Elapsed on the form's UI thread, so the handler can update lblMessage and call
        ' Close.
        myTimer.SynchronizingObject = Me
        myTimer.Interval = 5000
        myTimer.Enabled = True
	End Sub

	Private Sub Synchronise()

        Me.Icon = _
            SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, _
            "Budget Management", _
            Agora.Needle.IconManager.IconStyle.Icon16)

		Me.Text = SytarelMain.oAgora.Translate("@FILE_STORE_MAN") & " [" & Connection.Text & "]"

		SynchroniseMessage()
	End Sub

    Private Function SynchroniseMessage() As Boolean
        Dim msg As String

        msg = Connection.Database.TableHandlers.SystemMessage.GetMessage
        ' An empty message means none remains, which ends the display.
        If msg = "" Then
            _IsCloseAllowed = True
            Me.Close()
            Return False
        Else
            lblMessage.Text = msg
        End If
        Return True
    End Function

    Private Sub SystemMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		InitialiseForm()
		Synchronise()
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        IsCancelled = True
        _IsCloseAllowed = True
        Me.Close()
	End Sub

    Private Sub myTimer_Elapsed(ByVal sender As Object, _
        ByVal e As System.Timers.ElapsedEventArgs) Handles myTimer.Elapsed

        If IsCancelled Then Exit Sub

        ' Stopping the timer during the read keeps ticks from overlapping; it is left off if the
        ' form closes.
        myTimer.Enabled = False

        If Not SynchroniseMessage() Then Exit Sub

        myTimer.Enabled = True
    End Sub

    Private Sub SystemMessage_Closing(ByVal sender As Object, _
        ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        e.Cancel = Not _IsCloseAllowed

    End Sub

    Private Sub SystemMessage_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        myTimer.Enabled = False
    End Sub
End Class

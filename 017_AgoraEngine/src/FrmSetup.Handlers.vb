Partial Friend Class FrmSetup
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' The form that ClientSetupWindow shows: the default instance, made anew once the last one
	''' was disposed.
	''' </summary>
	Public Shared Property DefInstance() As FrmSetup
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New FrmSetup()
				m_InitializingDefInstance = False
			End If
			Return m_vb6FormDefInstance
		End Get
		Set(ByVal Value As FrmSetup)
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	''' <summary>
	''' True unless the form was closed with OK.
	''' </summary>
	Public ReadOnly Property Cancelled() As Boolean
		Get
			Return mFormCancelled
		End Get
	End Property
	
	''' <summary>
	''' Closes the form without saving; Cancelled stays True.
	''' </summary>
	Private Sub CmCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmCancel.Click
		mFormCancelled = True
		Me.Close()
	End Sub
	
	''' <summary>
	''' Opens the add part of the connections menu under the button.
	''' </summary>
	Private Sub CmAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmAdd.Click
		MenuAddPopup(True)
		ConMenuConnections.Show(CmAdd, New System.Drawing.Point(0, CmAdd.Height))
	End Sub
	
	''' <summary>
	''' Entering the DSN box lists the data sources again, so a DSN made meanwhile shows up.
	''' </summary>
	Private Sub CbDSN_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CbDSN.Enter
		ReloadDSNCombo()
	End Sub
	
	''' <summary>
	''' Like the other connection fields, each change is written back to the current connection,
	''' except while the list is being reloaded.
	''' </summary>
	Private Sub CbDSN_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CbDSN.TextChanged
		If mDSNcomboLock > 0 Then Exit Sub
		ConnectionRetrieve()
		ToolTip1.SetToolTip(CbDSN, CbDSN.Text)
	End Sub
	
	''' <summary>
	''' Refills the DSN list for the current connection's engine and keeps the text typed so far.
	''' </summary>
	Private Sub ReloadDSNCombo()
		Dim DSNText As String
		
		If mCurrentConnection < 1 Or mCurrentConnection > EngineBase.curcon.Count Then Exit Sub
		mDSNcomboLock += 1
		Try
			DSNText = CbDSN.Text
			DSNAndDriversComboLoad(CbDSN, CbWork, EngineBase.curcon.Item(mCurrentConnection).Engine)
			CbDSN.Text = DSNText
		Finally
			mDSNcomboLock -= 1
		End Try
	End Sub
	
	''' <summary>
	''' Lists every connection (Tag = its index in curcon, ticked when enabled) and shows the
	''' details of the current one, or of the primary connection when none is current.
	''' </summary>
	Private Sub ConnectionDetailsDisplayAll()
		Dim ConIndex As Short
		Dim Row As System.Windows.Forms.ListViewItem
		
		mConnectionTransfer = True
		LvConnections.Items.Clear()
		For ConIndex = 1 To EngineBase.curcon.Count
			With EngineBase.curcon.Item(ConIndex)
				If .Visible Or .Enabled Then
					Row = LvConnections.Items.Add(EngineBase.TranslateMes(.ProductDesc))
					Row.Tag = CStr(ConIndex)
					Select Case .Engine
						Case LS_CONNECTION.IS_ACCESS, LS_CONNECTION.IS_XL, LS_CONNECTION.IS_FOXPRO
							Row.SubItems.Add(.Database)
							Row.SubItems.Add(.DSN)
						Case Else
							Row.SubItems.Add(.DSN)
							Row.SubItems.Add(.Database)
					End Select
					Row.SubItems.Add(.Version)
					Row.SubItems.Add(.Author)
					Row.SubItems.Add(CStr(.Compiled))
					Row.SubItems.Add(.ProductCode)
					Row.Checked = .Enabled
				End If
			End With
		Next ConIndex
		mConnectionTransfer = False
		If LvConnections.Items.Count = 0 Then Exit Sub
		
		If mCurrentConnection < 1 Or mCurrentConnection > EngineBase.curcon.Count Then
			mCurrentConnection = EngineBase.curcon.PrimaryIndex
		End If
		If mCurrentConnection < 1 Then mCurrentConnection = CShort(LvConnections.Items(0).Tag)
		For Each Row In LvConnections.Items
			Row.Selected = (CShort(Row.Tag) = mCurrentConnection)
		Next
		ConnectionsClickEvent()
	End Sub
	
	''' <summary>
	''' Adds an OLAP cube connection through the cube definition generator, then shows the
	''' connections again.
	''' </summary>
	Private Sub ProductAddCube()
		Dim DbList() As String = Nothing
		Dim Count As Short
		
		If EngineBase.ConnectOLAP(csEngineBase.LS_CONNECT_OLAP_GEN.IS_SETUP, mCurrentConnection, DbList, Count) Then Exit Sub
		EngineBase.ConnectRefesh()
		ConnectionDetailsDisplayAll()
		System.Windows.Forms.Application.DoEvents()
		ConnectionsClickEvent()
	End Sub
	
End Class

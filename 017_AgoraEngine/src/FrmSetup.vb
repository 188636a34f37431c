' Defines a Windows Forms setup dialog with its buttons, combo box, text boxes and per-form state
' flags. The constructor records a shared default instance before building the controls. Dispose
' releases the component container and then the base form.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class FrmSetup
	Inherits System.Windows.Forms.Form
	
	Private EngineBase As New csEngineBase
    Private mCmProductArrayDelete_Visible As Boolean
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CmTest As System.Windows.Forms.Button
    Public WithEvents CmCancel As System.Windows.Forms.Button
    Public WithEvents CmOK As System.Windows.Forms.Button
    Public WithEvents CmHelp As System.Windows.Forms.Button
    Public WithEvents CmAdd As System.Windows.Forms.Button
    Public WithEvents CmProductArrayDelete As System.Windows.Forms.Button
    Public WithEvents CmLanguageSettings As System.Windows.Forms.Button
    Public WithEvents FrButtons As System.Windows.Forms.Panel
    Public WithEvents CbWork As System.Windows.Forms.ComboBox
    Public WithEvents CmFentenoInstall As System.Windows.Forms.Button
    Public WithEvents TxProductSubAlias As System.Windows.Forms.TextBox
    Public WithEvents CkDSNOther As System.Windows.Forms.CheckBox
    Public WithEvents TxAccessFile As System.Windows.Forms.TextBox
    Public WithEvents TxProductSubDescription As System.Windows.Forms.TextBox
    Public WithEvents LbProductSubCode As System.Windows.Forms.Label
    Public WithEvents FrProductSubIndex As System.Windows.Forms.GroupBox
    Public MainMenu1 As System.Windows.Forms.MainMenu
	''' <summary>
	''' Shared across all instances. It is assigned at most once, by the first construction that
	''' qualifies, and never cleared here.
	''' </summary>
	Private Shared m_vb6FormDefInstance As FrmSetup
	Private Shared m_InitializingDefInstance As Boolean
	
	Private mCurrentSqlDSN As String
	Private mFormLoading As Boolean
	
	Private mCurrentConnection As Short
	
	Private mConnectionTransfer As Boolean
	
	Private mDisableLangCombo As Short
	
	Private mFormActiveDone As Boolean
	Private mFormActiveSuppress As Boolean
	
	Private mDSNcomboLock As Integer
	Private mFormCancelled As Boolean
	
	Private mFormSuperMode As Boolean
	
	Private mFormInstallModeActive As Boolean
	
	Private Const LS_DUMMY_PASSWORD As String = "DummyPassword"
	
	Public Sub New()
		MyBase.New()
		' Once a default instance exists, later instances are built normally but leave the stored
		' default unchanged.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				' If the executing assembly has no entry point, EntryPoint is Nothing and reading
				' DeclaringType throws. The empty Catch swallows that, so construction still
				' finishes, just without setting a default.
				Try
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		InitializeComponent()
	End Sub
	
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' components can be Nothing when no component was registered. Managed resources are
		' released only on an explicit Dispose, not from finalization.
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
End Class

Option Strict On

''' <summary>
''' Every member forwards to NeedleMain and keeps nothing in this object. FormValidation and
''' ResourceManager reach the same NeedleMain by name, so the helpers returned here are the ones
''' they use too.
''' </summary>
Public Class Main

    Public ReadOnly Property WindowManager() As WindowManagement
        Get
            Return NeedleMain.WindowManager
        End Get
    End Property

    Public ReadOnly Property SqlHandlerMiscellaneous() As SqlHandlerMiscellaneous
        Get
            Return NeedleMain.SqlHandlerMiscellaneous
        End Get
    End Property

    Public ReadOnly Property FormsControlFunctions() As FormsControlFunctions
        Get
            Return NeedleMain.FormsControlFunctions
        End Get
    End Property

    ''' <summary>
    ''' Both the getter and the setter go straight to NeedleMain.ProjectClientGroup. A value written
    ''' here is what NeedleMain returns to any other reader.
    ''' </summary>
    Public Property ProjectClientGroup() As String
        Get
            Return NeedleMain.ProjectClientGroup
        End Get
        Set(ByVal Value As String)
            NeedleMain.ProjectClientGroup = value
        End Set
    End Property

    Public ReadOnly Property StatusForm() As StatusForm
        Get
            Return NeedleMain.StatusForm
        End Get
    End Property

    Public ReadOnly Property SystemIcons() As SystemIcons
        Get
            Return NeedleMain.SystemIcons
        End Get
    End Property

    Public ReadOnly Property WindowMetrics() As WindowMetrics
        Get
            Return NeedleMain.WindowMetrics
        End Get
    End Property

    Public ReadOnly Property Agora() As AgoraFacade
        Get
            Return NeedleMain.oAgora
        End Get
    End Property

    ''' <summary>
    ''' The brackets let the property take the name of the String keyword. It returns the _String
    ''' helper that ResourceManager also uses to build its debug messages.
    ''' </summary>
    Public ReadOnly Property [String]() As _String
        Get
            Return NeedleMain.String
        End Get
    End Property

    Public ReadOnly Property CallStack() As CallStack
        GET
            Return NeedleMain.CallStack
        End GET
    End Property

    Public ReadOnly Property ObjectTool() As ObjectTool
        GET
            Return NeedleMain.ObjectTool
        End GET
    End Property

    Public ReadOnly Property Interop() As Interop
        GET
            Return NeedleMain.Interop
        End GET
    End Property

    Public ReadOnly Property Debug() As Debug
        GET
            Return NeedleMain.Debug
        End GET
    End Property

    ''' <summary>
    ''' With the defaults this shows an OK-only error box with no owner window. Every argument is
    ''' passed through unchanged.
    ''' </summary>
    Public Function SafeMessage( _
            ByVal Text As String, _
            Optional ByVal Caption As String = "", _
            Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, _
            Optional ByVal Icon As MessageBoxIcon = MessageBoxIcon.Error, _
            Optional ByVal Owner As IWin32Window = Nothing) As DialogResult

        Return NeedleMain.SafeMessage(Text, Caption, Buttons, Icon, Owner)

    End Function

    Public ReadOnly Property ResourceManager() As ResourceManager
        GET
            Return NeedleMain.ResourceManager
        End GET
    End Property

    Public ReadOnly Property FormValidation() As FormValidation
        GET
            Return NeedleMain.FormValidation
        End GET
    End Property

   Public Function GetSerialisedString(ByVal d As DateTime) As String

        Return NeedleMain.GetSerialisedString(d)

    End Function

    ''' <summary>
    ''' The two FileToByteArray overloads differ only in taking one or two file names. Each returns
    ''' whatever NeedleMain produces for those names.
    ''' </summary>
    Public Function FileToByteArray( _
            ByVal FileName As String) As Byte()

        Return NeedleMain.FileToByteArray(FileName)

    End Function

    Public Function FileToByteArray( _
            ByVal FileName1 As String, _
            ByVal FileName2 As String) As Byte()

        Return NeedleMain.FileToByteArray(FileName1, FileName2)

    End Function

    Public Function ByteArrayToFile( _
            ByVal File As Byte(), _
            ByVal FileName As String) As Boolean

        Return NeedleMain.ByteArrayToFile(File, FileName)

    End Function

    Public Function StringToFile( _
            ByVal s As String, _
            ByVal FileName As String) As Boolean

        Return NeedleMain.StringToFile(S, FileName)

    End Function

    Public Function IsFileInUse( _
            ByVal FileName As String) As Boolean

        Return NeedleMain.IsFileInUse(FileName)

    End Function

    ''' <summary>
    ''' By default the address may be up to 255 characters and is required. A caller who allows an
    ''' empty value must pass IsRequired = False explicitly.
    ''' </summary>
    Public Function CheckEmailAddressBasic( _
            ByVal Value As String, _
            Optional ByVal MaxLength As Integer = 255, _
            Optional ByVal IsRequired As Boolean = True) As Boolean

        Return NeedleMain.CheckEmailAddressBasic(Value, MaxLength, IsRequired)

    End Function

    ''' <summary>
    ''' Hands back the ListView selection collection that NeedleMain.Lookup returns for the given
    ''' detail.
    ''' </summary>
    Public Function Lookup( _
            ByVal Data As Lookup.DetailBasic) _
            As ListView.SelectedListViewItemCollection

        Return NeedleMain.Lookup(Data)

    End Function

    Public Sub Report( _
            ByVal Title As String, _
            ByVal WindowMetrics As WindowMetricDetail, _
            ByVal Message As String, _
            ByVal HelpClickAddress As EventHandler)

        NeedleMain.Report(Title, WindowMetrics, Message, HelpClickAddress)

    End Sub

    ''' <summary>
    ''' IsCancelled is ByRef and is handed on ByRef, so the caller's own variable receives the
    ''' cancel flag set inside NeedleMain. Check it before using the returned string.
    ''' </summary>
    Public Function InputMessageBox( _
            ByVal Prompt As String, _
            ByVal DefaultValue As String, _
            ByRef IsCancelled As Boolean, _
            ByVal Icon As Drawing.Icon, _
            Optional ByVal Caption As String = "") As String

        Return NeedleMain.InputMessageBox( _
            Prompt, DefaultValue, IsCancelled, Icon, Caption)

    End Function


    ''' <summary>
    ''' The About window is modal unless the caller passes IsModal = False.
    ''' </summary>
    Public Sub ShowAbout( _
            ByVal ProductName As String, _
            ByVal ProductIcon As Drawing.Icon, _
            Optional ByVal IsModal As Boolean = True)

        NeedleMain.ShowAbout(ProductName, ProductIcon, IsModal)

    End Sub

    ''' <summary>
    ''' Each construction calls NeedleMain.EnsureInitialised before returning, so members read after
    ''' New see initialised NeedleMain state. Creating several Main objects makes that call each
    ''' time.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        NeedleMain.EnsureInitialised()

    End Sub

    Public ReadOnly Property DefaultIconStyle() As IconManager.IconStyle
        GET
            Return NeedleMain.DefaultIconStyle
        end GET
    end Property

    ''' <summary>
    ''' The result is an Integer, not the chosen string. As with InputMessageBox, IsCancelled
    ''' reaches the caller by reference.
    ''' </summary>
    Public Function InputComboBox( _
            ByVal Prompt As String, _
            ByVal Values As List(Of String), _
            ByVal DefaultIndex As Integer, _
            ByRef IsCancelled As Boolean, _
            Optional ByVal Caption As String = "", _
            Optional ByVal HelpKey As String = "", _
            Optional ByVal Icon As Drawing.Icon = Nothing) As Integer

        Return NeedleMain.InputComboBox( _
                Prompt, Values, DefaultIndex, IsCancelled, _
                Caption, HelpKey, Icon)

    End Function

End Class

Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' Vision and Other Renverex system client utilities
''' </summary>
<ProgId("RenverexSystem_NET.csSystem")> _
Public Class csSystem



  Private EngineBase As csEngineBase

  ''' <summary>
  ''' Every member of this class dereferences EngineBase, so this must be called before anything
  ''' else is used. Otherwise calls fail with a NullReferenceException.
  ''' </summary>
  Friend Sub Initialize(ByRef pEngineBase As csEngineBase)

    EngineBase = pEngineBase

  End Sub
  ''' <summary>
  ''' Boolean. True system could not Connect to the Database server
  ''' </summary>
  Public Property ConnectionFailure() As Boolean
    Get
      ' The flag is held on EngineBase.ec, so every wrapper initialized with the same engine base
      ' reads and writes the same value.
      Return EngineBase.ec.ConnectionFailure
    End Get

    Set(ByVal Value As Boolean)
      EngineBase.ec.ConnectionFailure = Value
    End Set
  End Property
  ''' <summary>
  ''' Boolean. True if the Vision re-install is not complete (reboot required)
  ''' </summary>
  Public ReadOnly Property InstallNotComplete() As Boolean
    Get
      Return EngineBase.ec.InstallNotComplete
    End Get

  End Property
  ''' <summary>
  ''' Boolean True - we are installing via a 'cmd line' option. Used by Alchemy
  ''' </summary>
  Public Property InstallMode() As Boolean
    Get
      Return EngineBase.ec.InstallMode
    End Get
    Set(ByVal Value As Boolean)
      EngineBase.ec.InstallMode = Value
    End Set

  End Property

  Public Property WebServiceMode() As Boolean
    Get
      Return EngineBase.ec.WebServiceMode
    End Get
    Set(ByVal Value As Boolean)
      EngineBase.ec.WebServiceMode = Value
    End Set
  End Property

  ''' <summary>
  ''' Set the engine session ID. Used by AlchemyService.asmx
  ''' </summary>
  Public Property SessionId() As String
    Get
      Return EngineBase.ec.SessionId
    End Get
    Set(ByVal Value As String)
      EngineBase.ec.SessionId = Value
    End Set

  End Property

  ''' <summary>
  ''' Set the party SessionIdUserLogon. Used by AlchemyService.asmx
  ''' </summary>
  Public Property SessionIdUserLogon() As Decimal
    Get
      Return EngineBase.ec.SessionIdUserLogon
    End Get
    Set(ByVal Value As Decimal)
      EngineBase.ec.SessionIdUserLogon = Value
    End Set

  End Property

  ''' <summary>
  ''' Read/Set the Party Optional Thread Session ID.
  ''' </summary>
  Public Property ThreadSessionId() As String
    Get
      ' This maps to ec.SessionIdThread, which has a different name from the property.
      Return EngineBase.ec.SessionIdThread
    End Get
    Set(ByVal Value As String)
      EngineBase.ec.SessionIdThread = Value
    End Set
  End Property

  ''' <summary>
  ''' Party Optional Thread Session Index.
  ''' </summary>
  Public Property SessionThreadIndex() As Integer
    Get
      Return EngineBase.ec.SessionThreadIndex
    End Get
    Set(ByVal Value As Integer)
      EngineBase.ec.SessionThreadIndex = Value
    End Set

  End Property
  ''' <summary>
  ''' Boolean. True Party is connected (second >=).
  ''' </summary>
  Public ReadOnly Property Started() As Boolean
    Get
      ' Any start count of 1 or more counts as started, so this is the same test as StartCount >
      ' 0.
      Return EngineBase.ec.Start > 0
    End Get

  End Property
  ''' <summary>
  ''' Number of times Party Engine.Start has been called in this instance
  ''' </summary>
  Public ReadOnly Property StartCount() As Integer
    Get
      Return EngineBase.ec.Start
    End Get
  End Property
  ''' <summary>
  ''' Normally "!" To allow replacement of "'" prior to use in Sql execution
  ''' </summary>
  Public ReadOnly Property Bang() As String
    Get
      ' This is a fixed literal and is not read from configuration.
      Return "!"
    End Get

  End Property

  ''' <summary>
  ''' List of Applications that can be Started in this version
  ''' </summary>
  Public ReadOnly Property LastASCII() As String
    Get
      Return EngineBase.ec.LastASCII

    End Get
  End Property
  ''' <summary>
  ''' Boolean. True if System is a DeveloperMode System
  ''' </summary>
  Public ReadOnly Property ModeDeveloper() As Boolean
    Get
      Return EngineBase.curSerialisation.DeveloperMode

    End Get
  End Property
  ''' <summary>
  ''' Boolean. True if in Demo Mode.
  ''' </summary>
  Public ReadOnly Property ModeDemo() As Boolean
    Get
      Return EngineBase.curSerialisation.DemoMode
    End Get

  End Property
  ''' <summary>
  ''' Used to extract the Engine Version. MAJOR.MINOR.BUILD.REVISION YYY.RRR.III.NNN
  ''' </summary>
  Public ReadOnly Property Version() As String
    Get
      Return EngineBase.ApplicationVersion

    End Get
  End Property

  Public ReadOnly Property LsEngineName() As String
    Get
      ' This is the assembly name of the code that is running, trimmed. It is not the branded
      ' application name.
      Return Trim(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name)
    End Get
  End Property


  Public ReadOnly Property EngineVersion() As String
    Get
      Dim Ver, NewVer As String
      Dim Ex As System.Exception
      Try
        NewVer = My.Application.Info.Version.Major & "." & _
                        My.Application.Info.Version.Minor & "." & _
                        My.Application.Info.Version.Build & "." & _
                        My.Application.Info.Version.Revision
        Ver = NewVer
      Catch Ex

        ' Any failure while reading the version gives the literal "unknown" instead of an
        ' exception.
        Ver = "unknown"

      End Try

      Return Ver
    End Get

  End Property
  ''' <summary>
  ''' the number of times the (master) engine 'start' has been invoked
  ''' </summary>
  Public ReadOnly Property EngineStarted() As Short
    Get
      ' CType to Short throws an OverflowException if the start count is above 32767. StartCount
      ' returns the same count as an Integer.
      Return CType(EngineBase.ec.Start, Short)


    End Get
  End Property
  ''' <summary>
  ''' The text to display  in Tool Tip
  ''' </summary>
  Public Property LogoToolTip() As String
    Get
      Return EngineBase.ec.ToolTip
    End Get
    Set(ByVal Value As String)
      EngineBase.ec.ToolTip = Value
    End Set
  End Property

  ''' <summary>
  ''' Boolean. True set on command line for no suprises project in which delay between start and end of the project can impact server performance or lock out other users :
  '''     - finer grain error detail and calltrace written to the message log
  '''     - disable splash screen change and closing logos etc
  ''' </summary>
  Public Property SilentRunning() As Boolean
    Get
      Return EngineBase.ec.SilentRunning
    End Get
    Set(ByVal Value As Boolean)
      EngineBase.ec.SilentRunning = Value
      ' Every assignment, True or False, also clears the pending error message.
      EngineBase.ec.SilentRunningErrorMessage = ""
    End Set
  End Property
  ''' <summary>
  ''' Any error messages .....i.e. Command Line Parameter errors
  ''' </summary>
  Public ReadOnly Property SilentRunningErrorMessage() As String
    Get
      Return EngineBase.ec.SilentRunningErrorMessage
    End Get

  End Property

  ''' <summary>
  ''' Boolean. True system is operating in a Windows Remote Terminal Services
  ''' Client access mode on a windows XP (or later) OS (Must also account for virtual memory requirement).
  ''' </summary>
  Public ReadOnly Property TerminalServerIsOS() As Boolean
    Get
      Return EngineBase.TerminalServerActive

    End Get
  End Property

  ''' <summary>
  ''' Returns the default application.
  ''' </summary>
  Public ReadOnly Property ApplicationID() As csEngineConstants.LS_APPLICATION
    Get
      Return EngineBase.ec.Application
    End Get

  End Property

  ''' <summary>
  ''' Gets or sets system installation directory - with trailing "\"  It is not possible or recommended to install more than one instance of Agora or Jet to the same machine
  ''' </summary>
  ''' <remarks>
  ''' the '"Vision"' 'Application-Product-Branding' 'name' will be the preferred LS_Reg commit dir reference. For instance in a software house
  ''' one can install n - jet Administrator AND n -version of Jet Finance etc
  ''' </remarks>
  Public Property ApplicationInstallDir() As String
    Get
      Return EngineBase.ec.AppInstallDir
    End Get
    Set(ByVal Value As String)
      ' The value is trimmed before the trailing-backslash test, so trailing spaces do not hide an
      ' existing "\".
      EngineBase.ec.AppInstallDir = Trim(Value)
      ' A path without a trailing backslash gets one appended. For example, "C:\Vision" becomes
      ' "C:\Vision\". An empty or blank value becomes "\".
      If Right(EngineBase.ec.AppInstallDir, 1) <> "\" Then EngineBase.ec.AppInstallDir &= "\"
      EngineBase.ClientSetData("LS_SYS", "AppInstallDir", EngineBase.ec.AppInstallDir)   'required for Jet.Exe to reference !!!
      ' The same normalized directory is also stored under the "VISION" key, so both client stores
      ' hold an identical value with a trailing "\".
      EngineBase.ClientSetData(UCase("Vision"), "InstallDir", EngineBase.ec.AppInstallDir)
    End Set
  End Property

  Public Property ApplicationBrandingVisible() As Boolean
    Get
      Return EngineBase.ec.Branding.LogoVisible
    End Get
    Set(ByVal Value As Boolean)
      EngineBase.ec.Branding.LogoVisible = Value
    End Set
  End Property

  ''' <summary>
  ''' Normally 'Jet' or 'Vision'
  ''' </summary>
  Public Property ApplicationName() As String
    Get
      ' The getter goes through BrandingAppNameGet and does not read Branding.Name directly. A
      ' value set here is only returned as that method reports it.
      Return EngineBase.BrandingAppNameGet
    End Get
    Set(ByVal Value As String)
      EngineBase.ec.Branding.Name = Value
    End Set
  End Property

  ''' <summary>
  ''' When the server version of 'Jet or Vision' application cannot be accessed to retrieve the logo and Icon
  ''' as is required when the server version is running via a web hosting server program
  ''' </summary>
  Public ReadOnly Property ApplicationBrandingOn() As Boolean
    Get
      Return EngineBase.ec.Branding.Enabled
    End Get

  End Property
  ''' <summary>
  ''' Get the Application Branding Name
  ''' </summary>
  Public ReadOnly Property ApplicationBrandingName() As String
    Get
      Return EngineBase.BrandingAppNameGet

    End Get
  End Property

  ''' <summary>
  ''' is Icon Required
  ''' </summary>
  Public ReadOnly Property ApplicationBrandingIconRequired() As Boolean
    Get
    End Get

  End Property
  ''' <summary>
  ''' Get Specific ID once ApplicationBrandingIconLoaded
  ''' </summary>
  Public ReadOnly Property ApplicationBrandingID() As Integer
    Get
    End Get

  End Property


  ''' <summary>
  ''' Get the desired iOpCode Icon for the Application Branding message header and window systray, taskbar
  ''' Returned as an image..... 1 => 16x16 2 => 32 x 32 3 => 48 x 48 (reserved)
  ''' </summary>
  Public ReadOnly Property ApplicationBrandingIcon(Optional ByVal Index1to2 As Short = 1) As Object
    Get
    End Get
  End Property
  Public ReadOnly Property ApplicationBrandingIconImage(Optional ByVal Index1to2 As Short = 1) As Object
    Get
    End Get
  End Property
  Public ReadOnly Property ApplicationBrandingLogoName() As String
    Get
      Return EngineBase.ec.Branding.LogoName
    End Get

  End Property
  Public ReadOnly Property ApplicationBrandingLogoFontName() As String
    Get
      Return EngineBase.ec.Branding.LogoFontName
    End Get
  End Property


  Public ReadOnly Property ApplicationBrandingLogoFontBold() As Boolean
    Get
      Return EngineBase.ec.Branding.LogoFontBold
    End Get

  End Property
  Public ReadOnly Property ApplicationBrandingLogoFontSize() As Single
    Get
      Return EngineBase.ec.Branding.LogoFontSize


    End Get

  End Property

  ''' <summary>
  ''' Boolean.True - if the Agora Application Module Has a Wish to show in the Main Application Menu
  ''' </summary>
  ''' <remarks>
  ''' False - the Application Module should not implicitly show itself in the translation window
  ''' Reflected by the "Show Pre-method/functions" application option.
  ''' </remarks>
  Public ReadOnly Property ApplicationModuleVisible(ByVal Module_Renamed As csEngineConstants.LS_APP_MODULE_VISIBLE) As Boolean
    Get
      ' The enum value is used directly as the index into AppModulesVisible.
      Return EngineBase.ec.AppModulesVisible(Module_Renamed)
    End Get

  End Property
  ''' <summary>
  ''' Boolean True: the Application always takes 1 User Count even though it runs on the same finger as another application.
  ''' Default - False: Only count one Agora User Count Per windows user regardless of the number of Agora client applications s/he runs.
  ''' </summary>
  Public Property ApplicationAlwaysTakesOneUserCount() As Boolean
    Get
      Return EngineBase.ec.AppAlwaysTakesOneUserCount
    End Get
    Set(ByVal Value As Boolean)
      EngineBase.ec.AppAlwaysTakesOneUserCount = Value
    End Set
  End Property

  ''' <summary>
  ''' Deprecated
  ''' </summary>
  Public Property JetSettingsDirectoryMasterOnlyMode() As Boolean
    Get
      Return EngineBase.ec.MasterSettingsDirOnlyMode
    End Get
    Set(ByVal Value As Boolean)
      EngineBase.ec.MasterSettingsDirOnlyMode = Value
    End Set
  End Property
  ''' <summary>
  ''' Read/Set whether to Store "Agora-Jet" Configuration Settings in under the current user:
  '''   SHGetFolderPath(SpecialFolder.ApplicationData & "\Renverex\Jet\Settings"
  '''   For run time Jet, redirect these Settings to under the Engine user profile
  ''' </summary>
  ''' <value>True/false</value>
  ''' <remarks>
  ''' LS_JET_PROFILING set in command line to enable this function
  ''' /LS_JET_PROFILING
  ''' </remarks>
  Public Property JetSettingsDirectoryProfilingActive() As Boolean
    Get
      Return EngineBase.UserAppDataDirActive
    End Get
    Set(ByVal Value As Boolean)
      EngineBase.UserAppDataDirActiveSet(Value)
    End Set
  End Property

  ''' <summary>
  ''' Read/Set whether to Force Store "Agora-Jet" Configuration Settings in under the current user:
  '''   SHGetFolderPath(SpecialFolder.ApplicationData & "\Renverex\Jet\Settings"
  '''   For run time Jet, redirect these Settings to under the Engine user profile
  ''' </summary>
  ''' <value>True/false</value>
  ''' <remarks>
  ''' LS_JET_PROFILING set in command line to enable this function
  ''' /LS_JET_PROFILING
  ''' To set LS_APPDATAUSER in environment variables to the full path where you want the registry items to be stored
  ''' Seet command line /LS_APPDATAUSER=c:\renverex\settings
  ''' </remarks>
  Public Sub JetSettingsDirectoryProfilingOverrideSet(ByVal Value As String)
    EngineBase.UserAppDataDirOverrideSet(Trim(Value))
  End Sub
  ''' <summary>
  ''' Get the Directory Path and/or Full FileName spec where Vision/Jet Registry Re-directed Items are stored.
  ''' </summary>
  Public Function JetSettingsDirectoryProfilingOverrideGet(ByRef Value As String) As Boolean
    ' The result comes back in two ways: as the Boolean return value and through the ByRef Value
    ' argument.
    Return EngineBase.UserAppDataDirOverrideGet(Value)
  End Function

  Public Function JetSettingsDirectoryProfilingUserProfilingDefaultGet() As String
    ' The subfolder is appended directly to GetUserAppDataDir with no separator added, and the
    ' result always ends in "\".
    Return EngineBase.GetUserAppDataDir() & "Renverex\Agora\Settings\"
  End Function
  ''' <summary>
  ''' Return the Jet Data Store as an oledb "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
  ''' </summary>
  Public ReadOnly Property JetDatabasePath() As String
    Get
      Return EngineBase.ec.SetupUpJetDBasePath
    End Get

  End Property
  Public ReadOnly Property JetDatabaseFileName() As String
    Get
      ' No separator is inserted here, so the file name is appended directly to the stored path.
      Return EngineBase.ec.SetupUpJetDBasePath & "LsAgEg10.mdb"
    End Get

  End Property
  ''' <summary>
  ''' true - the Directory is valid
  ''' </summary>
  Public ReadOnly Property AutoUpdateDirectoryIsValid() As Boolean
    Get
      'Returns Server Register Boolean
      Return EngineBase.ec.AutoUpdateDirectoryIsValid

    End Get

  End Property
  ''' <summary>
  ''' 2008.06.18 . GETS the directory. The Folder location of the setup.exe
  ''' </summary>
  ''' <remarks>
  ''' This "normally" in the MSP folder namespace. But just possibly may be in a root folder location
  ''' where an absense of Setup.Exe signifies redundancy or there is a No-Go condition with Automatic
  ''' set up.
  ''' </remarks>
  Public ReadOnly Property AutoUpdateDirectory() As String
    Get
      ' A True result from ServerRegisterFind is treated as "no AGAUTOUPDATEDIR entry" and clears
      ' the cached directory. Only a False result reads Dtext1 from curServerReg. Every read
      ' overwrites ec.AutoUpdateDirectory.
      If EngineBase.ServerRegisterFind("AGAUTOUPDATEDIR") Then
        EngineBase.ec.AutoUpdateDirectory = ""

      Else
        ' Trimmed here as well, matching the trim applied in AutoUpdateDirectorySet.
        EngineBase.ec.AutoUpdateDirectory = Trim(EngineBase.curServerReg.Dtext1)

      End If

      Return EngineBase.ec.AutoUpdateDirectory

    End Get


  End Property

  ''' <summary>
  ''' True if the Directory is Forced Installed even if the designated folder can no longer be found.
  ''' </summary>
  Public ReadOnly Property AutoUpdateDirectoryIsForced() As Boolean
    Get
      ' This uses the same ServerRegisterFind convention as AutoUpdateDirectory: True means no
      ' entry, so the result is not forced.
      If EngineBase.ServerRegisterFind("AGAUTOUPDATEDIR") Then
        EngineBase.ec.AutoUpdateIsForced = False
      Else
        ' AutoUpdateDirectorySet stores CInt(IsForced), which is -1 for True and 0 for False.
        ' Testing for a nonzero value is therefore what turns the stored number back into the
        ' flag.
        EngineBase.ec.AutoUpdateIsForced = EngineBase.curServerReg.Dlong <> 0
      End If

      Return EngineBase.ec.AutoUpdateIsForced
    End Get

  End Property

  ''' <summary>
  ''' Write Only.
  ''' </summary>
  Public WriteOnly Property SetWindowsToForeGroundWhenTranslating() As Boolean
    Set(ByVal Value As Boolean)
      EngineBase.ec.TransSetWindowToForeground = Value

    End Set
  End Property


  ''' <summary>
  ''' Get/Set Boolean. User logging is active if True
  ''' </summary>
  Public Property SystemUserLogging() As Boolean
    Get
      Return EngineBase.UserSystemLoggingStateGet

    End Get
    Set(ByVal Value As Boolean)
      EngineBase.UserSystemLoggingStateSet(Value)

    End Set
  End Property
  ''' <summary>
  ''' Get/Set the maximum number of days logs are held for.
  ''' </summary>
  Public Property SystemUserLoggingMaxDays() As Integer
    Get
      Return EngineBase.ec.LoggingUserMaxDays
    End Get
    Set(ByVal Value As Integer)
      EngineBase.ec.LoggingUserMaxDays = Value
      ' Changing the maximum days re-applies the logging state with the current ec.LoggingUser
      ' flag. This lets the new limit go through the same path as switching logging on or off,
      ' without changing whether logging is active.
      EngineBase.UserSystemLoggingStateSet(EngineBase.ec.LoggingUser)

    End Set
  End Property


  ''' <summary>
  ''' All label tags will have the same "Prefix" default"AGULOG-" to enable easy grouping
  ''' </summary>
  ''' <remarks>
  ''' Suffix YYYMMDD
  ''' Tag + DateCode
  ''' </remarks>
  Public ReadOnly Property SystemUserLoggingTag() As String
    Get
      Return "AGULOG-"

    End Get
  End Property
  ''' <summary>
  ''' Returns the date of the last Serialisation
  ''' </summary>
  Public Function SerialLastChange() As Date
    Return EngineBase.SerialLastChangeGet

  End Function

  ''' <summary>
  ''' Returns the date of the last "user clear" serialisation
  ''' </summary>
  Public Function SerialUserClearLastChange() As System.DateTime
    Return EngineBase.SerialUserClearLastChangeGet

  End Function
  ''' <summary>
  ''' Licensee
  ''' </summary>
  Public ReadOnly Property SerialLicensee() As String
    Get
      Return EngineBase.curSerialisation.Licensee
    End Get

  End Property
  ''' <summary>
  ''' Licensee Number
  ''' </summary>
  Public ReadOnly Property SerialLicenseeNo() As String
    Get
      Return EngineBase.curSerialisation.LicenseeNo
    End Get

  End Property

  ''' <summary>
  ''' Software Supplier that runs Agora
  ''' </summary>
  Public ReadOnly Property SerialSoftwareSupplier() As String
    Get
      Return EngineBase.curSerialisation.SoftwareSupplier
    End Get

  End Property

  ''' <summary>
  ''' System Serial Expiry Date
  ''' </summary>
  Public ReadOnly Property SerialExpiryDate() As System.DateTime
    Get
      Return EngineBase.curSerialisation.ExpiryDate
    End Get

  End Property

  ''' <summary>
  ''' Returns the name of the INSTALLED (Renverex Reporter) PDF printer.
  ''' </summary>
  Public ReadOnly Property PrinterNamePDF() As String
    Get
      ' There are two spaces between the branding name and "PDF". For example, "Vision" gives
      ' "Vision  PDF".
      Return EngineBase.BrandingAppNameGet & Space(2) & "PDF"
    End Get

  End Property

  ''' <summary>
  ''' 2010. Clears down the Register Install flags so the engine does not re-prompt you REBOOT And Restart
  ''' </summary>
  Public Sub InstallFlagClear()

    'InstallMode
    EngineBase.RegCommit(LS_REG.HKEY_LOCAL_MACHINE, "Software\Vision\LsAgEg10", "InstallMode", "No")

  End Sub

  ''' <summary>
  ''' "Starts the Agora Engine and optionally any Start Up Applications.
  ''' </summary>
  Public Function Start(ByRef DevelopmentKey As String, ByRef Application As csEngineConstants.LS_APPLICATION, ByRef ConnectOnlyToVision As Boolean) As csEngineConstants.LS_START

    Try

      ' Main runs before the install check, because InstallNotComplete is read from ec right after
      ' it.
      EngineBase.Main()
      ' When a reboot is pending, this returns IS_INSTALL_REQUIRED before the development key
      ' check and SystemStart, so the engine is not started.
      If EngineBase.ec.InstallNotComplete = True Then
        ' The warning is logged under this class's full type name with ".Start" appended, the same
        ' source used by the other Start log calls.
        EngineBase.LogEvent(Me.GetType().FullName & ".Start", "Please reboot before using Vision", LS_LOG_CATEGORY.IS_WARNING)
        ' The beep and message box appear only when SilentRunning is off. The warning is logged in
        ' either case.
        If EngineBase.ec.SilentRunning = False Then Beep() : MsgBox("Please reboot before using Vision", MsgBoxStyle.Critical, "Vision")

        Return csEngineConstants.LS_START.IS_INSTALL_REQUIRED

      End If
      ' The development key is checked before the application is recorded and before SystemStart.
      EngineBase.SecretDevelopmentKeyCheck(DevelopmentKey)
      ' The requested application is stored on ec before SystemStart is called.
      EngineBase.ec.Application = Application
      ' The return value is assigned through the function name, so execution continues to the log
      ' call below before returning.
      Start = EngineBase.SystemStart(ConnectOnlyToVision)
      ' ec.Start is logged after SystemStart, so the logged session count includes this call.
      EngineBase.LogMessage(Me.GetType().FullName & ".Start", _
                             "AsChildWhoShares " & _
                             "Application=" & Application & " " & _
                             "Session=" & EngineBase.ec.Start)
    Catch ex As Exception
      ' Any exception from the steps above is reported through SystemError and reduced to
      ' IS_OTHER_ERROR. The exception itself is not passed to the caller.
      EngineBase.SystemError(Me.GetType().FullName & ".Start", ex.Message)
      Return csEngineConstants.LS_START.IS_OTHER_ERROR
    End Try

  End Function
  ''' <summary>
  ''' Refresh all connections
  ''' </summary>
  Public Sub RefreshConnections()
    EngineBase.ConnectRefesh()

  End Sub
  ''' <summary>
  ''' Boolean. True if connection successfully closed.
  ''' </summary>
  Public Function Shutdown(ByRef Application As csEngineConstants.LS_APPLICATION) As Boolean
    Return EngineBase.SystemShutdown(Application)

  End Function

  ''' <summary>
  ''' Show the Option Dialog Box
  ''' </summary>
  Public Function ClientSetupWindow() As Boolean
    Return EngineBase.ClientSetupWindow()

  End Function

  ''' <summary>
  ''' Expose the Splash Screen Load
  ''' </summary>
  Public Sub SplashScreenLoad(ByRef BinaryImageCode As String)
    Dim PictureCode As String = ""

  End Sub
  ''' <summary>
  ''' Expose the Splash Screen
  ''' </summary>
  Public Sub SplashScreenUnload()
  End Sub
  ''' <summary>
  ''' Set the Master Client Install List
  ''' </summary>
  Public Sub JetSettingsDirectoryMasterSyncList(ByRef List As String)
    EngineBase.SyncClientGetVersionProductListSet(List)

  End Sub

  ''' <summary>
  ''' Check all client registers for good practice
  ''' </summary>
  Public Function ReadClientRegister() As Boolean

    Return EngineBase.ClientSystemDataRead

  End Function
  ''' <summary>
  ''' Set the directory
  ''' </summary>
  Public Sub AutoUpdateDirectorySet(ByRef Directory As String, ByRef IsForced As Boolean)
    Dim RegKey As String = ""
    Dim DText2, DText3 As String

    ' The cached values on ec are updated before the register commit, so they change even if the
    ' commit fails.
    EngineBase.ec.AutoUpdateDirectory = Trim(Directory)
    EngineBase.ec.AutoUpdateIsForced = IsForced
    ' CInt(True) is -1, not 1, and this is the value written to the register.
    ' AutoUpdateDirectoryIsForced reads it back with a "<> 0" test.
    EngineBase.ServerRegisterCommit("AGAUTOUPDATEDIR", CInt(IsForced), EngineBase.ec.AutoUpdateDirectory, , DText2, DText3)

  End Sub


  ''' <summary>
  ''' Boolean. True if RENVEREX network found
  ''' </summary>
  Public Function IsRenverex() As Boolean
    Return EngineBase.IsRenverexNetwork

  End Function

  ''' <summary>
  ''' Copy Server Services files outside of LsAlMsi.ocx for Alchemy
  ''' </summary>
  Public Sub AlchemyDirectoryUpdate(ByRef DestinationDirectory As String, ByRef SourceDirectory As String, ByRef ProductCode As String, ByRef ProductDescription As String)
    EngineBase.AlchemyDirectoryCopy(DestinationDirectory, SourceDirectory, ProductCode, ProductDescription)

  End Sub

  ''' <summary>
  '''   Clears down the serialisation
  ''' </summary>
  Public Sub SerialisationClearAll()
    EngineBase.SerialClearAll()

  End Sub
End Class

''' <summary>
''' 2011.06
''' </summary>
<ProgId("RenverexTreeHierarchy_NET.csTreeHierarchy")> _
Public Class csTreeHierarchy

  Private EngineBase As csEngineBase

  ''' <summary>
  ''' Every member of this class dereferences EngineBase, so this must be called before anything
  ''' else is used. Otherwise calls fail with a NullReferenceException.
  ''' </summary>
  Friend Sub Initialize(ByRef pEngineBase As csEngineBase)

    EngineBase = pEngineBase

  End Sub

  'Part insert.....a new tree item.
  ''' <summary>
  '''    Inserts ONLY a NEW Tree Hierarchy... do not call as return codes are  For ItemIndex and Item
  '''                                         thus a case of orphaned data
  ''' </summary>
  Public Function Insert() As Integer
    ' The return value is an Integer, unlike Update, which returns a Boolean.
    Return EngineBase.TreeInsert

  End Function

  ''' <summary>
  ''' Clears all nodes and allows a new tree to be defined
  ''' </summary>
  Public Sub Clear()
    EngineBase.TreeClear()
  End Sub

  'Part Save....insert or save
  ''' <summary>
  '''    Update or Insert tree information
  '''                                            For ItemIndex and Item
  ''' </summary>
  Public Function Update() As Boolean
    Return EngineBase.TreeUpdate

  End Function

  'Part find only
  ''' <summary>
  '''   Find NodeID
  ''' </summary>
  Public Function Find(ByVal Category As Integer, _
                       ByVal NodeID As Integer, _
                       Optional ByVal GetSecMaskInfo As Boolean = True) As Boolean
    Dim Result As Boolean
    Result = EngineBase.TreeFind( _
                                 Category, _
                                 NodeID, _
                                 GetSecMaskInfo _
                                 )
    Return Result

  End Function
  ''' <summary>
  '''   Find the Tree Hierarchy Item using Custom Sql
  '''   All Hierarchy Items are sorted correctly (Category, Parent) and in display order if necessary
  ''' </summary>
  Public Function CustomFind(ByVal SQLcmd As String, Optional ByVal GetSecMaskInfo As Boolean = False) As Boolean
    Return EngineBase.TreeCustomFind(SQLcmd, GetSecMaskInfo)

  End Function

  ''' <summary>
  '''   Return true if the current result set is at EOF (All Hierarchy Items read)
  ''' </summary>
  Public Function CustomEof() As Boolean
    Return EngineBase.TreeCustomEof

  End Function
  ''' <summary>
  '''   Move to the next record or Item
  ''' </summary>
  Public Sub CustomMoveNext()
    EngineBase.TreeCustomMoveNext()

  End Sub

  ''' <summary>
  ''' Enable the Developer to run a custom Sql execution
  ''' </summary>
  Public Sub CustomExecute(ByVal SQLcmd As String)
    Try
      ' The SQL text is passed on as given, with no changes made here.
      EngineBase.ConnectExecuteIDbCommandPrimary(SQLcmd, True)

    Catch ex As Exception
      ' A failed statement is reported as a warning and then rethrown, so the caller can tell from
      ' this method whether the SQL ran.
      EngineBase.SystemWarning("CustomExecute", ex.Message)
      Throw

    End Try
  End Sub

  'Part Delete
  ''' <summary>
  '''   Delete a Hierarchy Item together with all its dependencies
  ''' </summary>
  Public Function Delete(ByRef Category As Integer, ByRef NodeID As Integer) As Boolean
    Return EngineBase.TreeDelete(Category, NodeID)

  End Function

  ''' <summary>
  '''    Find all required first nodes. E.G. Find all children of jurisdiction parent ID=0
  ''' </summary>
  ''' <remarks>
  ''' The next stage is to call tree.find Category, ParentID and the ParentCode
  ''' </remarks>
  Public Function FindChildren(ByRef Category As Integer, _
                               ByRef ParentID As Integer, _
                               ByRef NodeIdList() As Integer, _
                               ByRef Count As Integer) As Boolean
    ' The child IDs and how many there are come back through the ByRef NodeIdList and Count
    ' arguments. The Boolean only reports the outcome.
    Return EngineBase.TreeFindChildren(Category, ParentID, NodeIdList, Count)

  End Function

  ''' <summary>
  ''' Items in memory (current) record
  ''' </summary>
  ''' <value>the value set</value>
  ''' <returns>the value set</returns>
  Public Property ItemCategory() As Integer
    Get
      ' All Item properties read and write the single curHTree record on the engine base. Running
      ' Find, CustomFind or CustomMoveNext may replace the values set here.
      Return EngineBase.curHTree.Category
    End Get
    Set(ByVal Value As Integer)
      EngineBase.curHTree.Category = Value

    End Set
  End Property
  ''' <summary>
  ''' Items in memory (current) record
  ''' </summary>
  ''' <value>the value set</value>
  ''' <returns>the value set</returns>
  Public Property ItemNodeID() As Integer
    Get
      Return EngineBase.curHTree.NodeID
    End Get
    Set(ByVal Value As Integer)
      EngineBase.curHTree.NodeID = Value

    End Set
  End Property
  ''' <summary>
  ''' Items in memory (current) record
  ''' </summary>
  ''' <value>the value set</value>
  ''' <returns>the value set</returns>
  Public Property ItemParentID() As Integer
    Get
      Return EngineBase.curHTree.ParentID
    End Get
    Set(ByVal Value As Integer)
      EngineBase.curHTree.ParentID = Value

    End Set
  End Property
  ''' <summary>
  ''' Items in memory (current) record
  ''' </summary>
  ''' <value>the value set</value>
  ''' <returns>the value set</returns>
  Public Property ItemNodeType() As Short
    Get
      Return EngineBase.curHTree.NodeType
    End Get
    Set(ByVal Value As Short)
      EngineBase.curHTree.NodeType = Value

    End Set
  End Property
  ''' <summary>
  ''' Items in memory (current) record
  ''' </summary>
  ''' <value>the value set</value>
  ''' <returns>the value set</returns>
  Public Property ItemNodeSubType() As Short
    Get
      Return EngineBase.curHTree.NodeSubType
    End Get
    Set(ByVal Value As Short)
      EngineBase.curHTree.NodeSubType = Value

    End Set
  End Property
  ''' <summary>
  ''' Items in memory (current) record
  ''' </summary>
  ''' <value>the value set</value>
  ''' <returns>the value set</returns>
  Public Property ItemTitle() As String
    Get
      Return EngineBase.curHTree.Title
    End Get
    Set(ByVal Value As String)
      EngineBase.curHTree.Title = Value

    End Set
  End Property
  ''' <summary>
  '''   Item mask value for a given index.
  ''' </summary>
  ''' <remarks>
  '''   Items in memory (current) record
  '''   Mask mode binary value for an index
  ''' </remarks>
  Default Public Property ItemSecMask(ByVal SecMode As csEngineConstants.LS_TREE_NODE_SECMASK_MODES, ByVal Index As Short) As Integer
    Get
      Dim SecModeIndex As Short
      ' Entries are searched from 1 to Count, and slot 0 is never read. If no entry has this
      ' SecMode, the Get ends without Return and yields 0.
      For SecModeIndex = 1 To EngineBase.curHTree.SecMasks.Count
        With EngineBase.curHTree.SecMasks.Item(SecModeIndex)
          If .SecMode = SecMode Then
            Return .SecMask(Index)
          End If
        End With
      Next SecModeIndex


    End Get
    Set(ByVal Value As Integer)
      ' SecModeIdx starts at 0 and the search loop runs from 1, so a value of 0 after the loop
      ' means no entry for this SecMode exists yet.
      Dim SecModeIndex, SecModeIdx As Short

      With EngineBase
        For SecModeIndex = 1 To .curHTree.SecMasks.Count
          If .curHTree.SecMasks.Item(SecModeIndex).SecMode = SecMode Then
            SecModeIdx = SecModeIndex
            Exit For
          End If
        Next SecModeIndex
        ' If no entry exists, a new one is appended. Count goes up first, and the array grows by
        ' one slot only when Count passes Max. For example, with Count=2 and Max=2, Count and Max
        ' both become 3, the array is resized to upper bound 3, and the new mode is stored at
        ' index 3.
        If SecModeIdx = 0 Then
          .curHTree.SecMasks.Count += 1
          If .curHTree.SecMasks.Count > .curHTree.SecMasks.Max Then
            .curHTree.SecMasks.Max += 1
            ' ReDim Preserve keeps the masks already stored in the earlier slots while adding the
            ' new slot at the end.
            ReDim Preserve .curHTree.SecMasks.Item(.curHTree.SecMasks.Max)
          End If
          ' The new entry takes the position equal to the updated Count, which is the slot just
          ' reserved above.
          SecModeIdx = CShort(.curHTree.SecMasks.Count)
          .curHTree.SecMasks.Item(SecModeIdx).SecMode = SecMode
        End If
        ' Only the mask at Index within the matched or newly created entry is written; masks at
        ' other indexes keep their values.
        .curHTree.SecMasks.Item(SecModeIdx).SecMask(Index) = Value

      End With

    End Set
  End Property
  ''' <summary>
  ''' Returns the Index for a given "Sec Mode"
  ''' </summary>
  Public ReadOnly Property ItemSecMaskIndex(ByVal SecMode As csEngineConstants.LS_TREE_NODE_SECMASK_MODES) As Short
    Get
      Dim SecModeIndex As Short
      With EngineBase
        ' Returns the 1-based position of the first entry with this SecMode, or 0 when there is
        ' none, which is the same "not found" value the ItemSecMask setter tests for.
        For SecModeIndex = 1 To .curHTree.SecMasks.Count
          If .curHTree.SecMasks.Item(SecModeIndex).SecMode = SecMode Then
            Return SecModeIndex
          End If
        Next SecModeIndex

      End With
    End Get
  End Property
  ''' <summary>
  '''   Read only - the maximum number of SecMasks that can be catered for.
  ''' </summary>
  ''' <returns>9</returns>
  Public ReadOnly Property ItemSecMaskMax() As Short

    Get
      Return 9

    End Get
  End Property
  ''' <summary>
  '''   Default Code that can be used as a Tag or to group Items together
  ''' </summary>
  ''' <remarks>
  '''   Items in memory (current) record
  ''' </remarks>
  Public Property ItemCode() As String
    Get
      Return EngineBase.curHTree.Code
    End Get
    Set(ByVal Value As String)
      EngineBase.curHTree.Code = Value

    End Set
  End Property
  Public Property ItemComments() As String
    Get
      Return EngineBase.curHTree.Comments
    End Get
    Set(ByVal Value As String)
      EngineBase.curHTree.Comments = Value

    End Set
  End Property
  ''' <summary>
  '''    reserved for future use
  ''' </summary>
  Public Property ItemLinkID(ByVal Index1to2 As Short) As Integer
    Get
      Return EngineBase.curHTree.LinkID(Index1to2)
    End Get

    Set(ByVal Value As Integer)
      EngineBase.curHTree.LinkID(Index1to2) = Value

    End Set
  End Property
  ''' <summary>
  ''' DO NOT USE. Other Long Integer available for user modification.
  ''' </summary>
  Public Property ItemOther() As Integer
    Get
      Return EngineBase.curHTree.Other
    End Get
    Set(ByVal Value As Integer)
      EngineBase.curHTree.Other = Value

    End Set
  End Property
  ''' <summary>
  ''' Class managed.
  ''' </summary>
  Public Property ItemModifiedBy() As String
    Get
      Return EngineBase.curHTree.ModifiedBy
    End Get
    Set(ByVal Value As String)
      EngineBase.curHTree.ModifiedBy = Value

    End Set
  End Property
  ''' <summary>
  ''' Class Managed. Last time hierarchy item was modified
  ''' </summary>
  Public Property ItemModified() As Date
    Get
      Return EngineBase.curHTree.Modified
    End Get
    Set(ByVal Value As Date)
      EngineBase.curHTree.Modified = Value

    End Set
  End Property
  ''' <summary>
  ''' True if Associated Exhibits are locked or encrypted.
  ''' </summary>
  Public Property ItemLocked() As Boolean
    Get
      Return EngineBase.curHTree.Locked
    End Get
    Set(ByVal Value As Boolean)
      EngineBase.curHTree.Locked = Value

    End Set
  End Property

  ''' <summary>
  '''   Return boolean when a Tree Hierarchy has been changed Outside of the Vision or Agora
  '''   environment. True no external modification performed on the Hierarchy.
  ''' </summary>
  Public Function IsCRCValid() As Boolean
    Return EngineBase.TreeIsCRCValid

  End Function

End Class

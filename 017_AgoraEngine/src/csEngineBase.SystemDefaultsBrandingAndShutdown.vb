' Loads installation settings from the local-machine registry into the shared engine state ec, and
' tears the engine down when its last user leaves. SystemDefaultsSet calls SystemAppModulesFind
' once per module flag, then SystemBrandingFind and SystemBrandingRenameFind for the branding
' fields. Each of these helpers wraps RegFind and falls back to a supplied default. SystemShutdown
' treats ec.Start as a count of callers sharing the engine and only releases connections,
' temporary folders, the Jet database and the log at the last one. SystemConnectionFailedMessage
' formats the text shown when a database connection cannot be opened.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Security.Principal
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Windows.Forms

Partial Friend Class csEngineBase
	Inherits csEngineBaseGlobals


    ''' <summary>
    ''' Fills ec with module visibility flags and branding settings. Each setting is looked up by
    ''' key with a default, so a machine with no registry entries still ends up with a full set of
    ''' values.
    ''' </summary>
    Public Sub SystemDefaultsSet()

        Dim sActualOrder As String = ""
        Dim iIndex As Short
        Dim sIndex As String = ""
        Dim sPattern As String = ""
        Dim sReplaceStr As String = ""
        Dim sReplaceWith As String = ""

        Try

            Call EngineDatabaseInitialize()
            '
            Lang.Default_Renamed = 0
            ' An existing LastASCII is kept; only an empty value is replaced by LE_LAST_ASCII.
            ec.LastASCII = xif(ec.LastASCII = "", LE_LAST_ASCII, ec.LastASCII)
            '
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_CUBE_ANALYSIS, "XLCubeAnalysis")
            ' Each call stores one entry of ec.AppModulesVisible. Calls passing False keep the
            ' module hidden when its registry entry is absent or blank, and the rest default to
            ' visible.
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_DRILLDOWN, "XLDrilldown")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_COLLATOR, "XLCollator")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_WORD_CUBE_ANALYSIS, "WordCubeAnalysis")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_WORD_DRILLDOWN, "WordDrilldown")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_MICROSOFT_ANALYSIS_SERVICES, "MicrosoftAnalysisServicies", False)
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_CONSOLIDATION_EXTENSION, "ConsolidationsExtensions")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_SECURITY_VIEWS, "SecurityViews")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_SECURITY_REMOTE, "SecurityRemote")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_REPORT_DESIGNER_WIZARD, "ReportDesignerWizard")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_ALCHEMY_QUERY_EXPORT_IMPORT, "AlchemyQueriesExportImport")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_FORMAT_TABLES, "FormatTables")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_ALERTS, "Alerts")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_EMAIL, "Email")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_REPORT_WIZARD, "ReportWizard")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_DATA_WAREHOUSE, "DataWarehouse", False)
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_DATA_WAREHOUSE_PUMP, "DataWarehousePump", False)
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_REPORT_WRITER, "ReportWriter")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_ETL, "ETL")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_RALBETEC_VBM, "SunVBM", False)
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_GENERIC_BUDGET_MANAGEMENT, "GenericVBM")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_FENTENO_QUERY_SERVICES, "FentenoQueryServices")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_XL, LS_CONNECTION_PLATFORM_XL)
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_WORD, "Word")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_EXECUTIVE, "Executive")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_ALERT, "Alert")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_GENERATOR, "Generator")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_REPORT_DESK, "ReportDesk")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_CUBE_ANALYSIS, "CubeAnalysis")
            ' DataWarehouse, DataWarehousePump and ReportWriter were already read above. These
            ' later calls use the same defaults as above, and because they run last, their results
            ' are the ones kept.
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_DATA_WAREHOUSE, "DataWarehouse", False)
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_DATA_WAREHOUSE_PUMP, "DataWarehousePump", False)
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_APP_REPORT_WRITER, "ReportWriter")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_REPORT_DESIGNER, "XLReportDesigner")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_ANALYSIS, "XLAnalysis")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_COMMENT_VIEWER, "XLCommentViewer")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_FUNCTION_LAUNCHER, "XLFunctionLauncher")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_FORMULA_EXPORT_IMPORT, "XLFormulaExportImport")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_FORMULA_FILL, "XLFormulaFill")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_ALERTS, "XLAlerts")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_XL_PRODUCT_TASK, "XLProductTask")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_PRODUCT_LANGUAGES, "ProductLanguages")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_USER_DEFINED_OUTPUTS, "UserDefinedOutputs")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_QUERY_WIZARD, "QueryWizard")
            Call SystemAppModulesFind(csEngineConstants.LS_APP_MODULE_VISIBLE.IS_CUSTOM_FENTENO, "CustomFenteno")

            With ec

                'Branding
                Call SystemBrandingFind("Enabled", sActualOrder, "No")
                ' sActualOrder holds either the registry text or the default after each lookup.
                ' Because this one buffer is reused, each field must be parsed before the next
                ' lookup overwrites it.
                .Branding.Enabled = IsYes(sActualOrder)
                Call SystemBrandingFind("ID", sActualOrder, "1")
                .Branding.ID = CInt(ValDouble(sActualOrder))
                Call SystemBrandingFind("Name", sActualOrder, "Vision")
                .Branding.Name = VB.Trim(sActualOrder)
                Call SystemBrandingFind("LogoVisible", sActualOrder, "Yes")
                .Branding.LogoVisible = IsYes(sActualOrder)
                Call SystemBrandingFind("LogoName", sActualOrder, UCase("Vision"))
                .Branding.LogoName = VB.Trim(sActualOrder)
                Call SystemBrandingFind("LogoFontName", sActualOrder, "")
                .Branding.LogoFontName = VB.Trim(sActualOrder)
                Call SystemBrandingFind("LogoFontSize", sActualOrder, "10")
                ' Val reads only the leading number, so the default "10" gives 10.0 and text with
                ' no leading digits gives 0.
                .Branding.LogoFontSize = CSng(Val(VB.Trim(sActualOrder)))
                Call SystemBrandingFind("LogoFontBold", sActualOrder, "No")
                .Branding.LogoFontBold = IsYes(sActualOrder)
                Call SystemBrandingFind("IconRemapping", sActualOrder, "No")
                .Branding.IconRemapping = IsYes(sActualOrder)
                Call SystemBrandingFind("HelpFileName", sActualOrder, "")
                .Branding.HelpFileName = VB.Trim(sActualOrder)
                Call SystemBrandingFind("HelpCommandLine", sActualOrder, "")
                .Branding.HelpCommandLine = VB.Trim(sActualOrder)
                Call SystemBrandingFind("HelpMode", sActualOrder, "")
                .Branding.HelpMode = UCase(VB.Trim(sActualOrder))
                Call SystemBrandingFind("ProductView", sActualOrder, "")
                .Branding.ProductViewDefault = VB.Trim(sActualOrder)
                'Brand renaming
                If SystemBrandingRenameFind("Count", sActualOrder, "0") Then
                    ' SystemBrandingRenameFind returns True when it substituted the default, so a
                    ' missing Count means there are no renaming rules.
                    .Branding.NewName.Count = 0
                Else
                    ' A Count too large for a Short makes CShort throw. The Catch below reports
                    ' it, and the rest of the branding setup is skipped.
                    .Branding.NewName.Count = CShort(ValCurrency(sActualOrder))
                End If
                If .Branding.NewName.Count <> 0 Then
                    For iIndex = 1 To .Branding.NewName.Count
                        ' Rule keys are numbered from 1 with three digits and a dash; for example,
                        ' iIndex 7 reads "007-Pattern", "007-Replace" and "007-With".
                        sIndex = VB.Format(iIndex, "000") & "-"
                        ' Each nested test goes on only when the previous key was actually read
                        ' (False). A rule with any of its three keys missing is therefore skipped
                        ' silently, without the log message.
                        If SystemBrandingRenameFind(sIndex & "Pattern", sPattern, "") = False Then
                            If SystemBrandingRenameFind(sIndex & "Replace", sReplaceStr, "") = False Then
                                If SystemBrandingRenameFind(sIndex & "With", sReplaceWith, "") = False Then
                                    ' Pattern and Replace must be non-blank after trimming, while
                                    ' With only needs to be non-empty, so a With made of spaces is
                                    ' accepted.
                                    If VB.Trim(sPattern) = "" Or VB.Trim(sReplaceStr) = "" Or sReplaceWith = "" Then
                                        Call LogMessage("ERROR", "invalid brand renaming")
                                    Else
                                        ' ReDim Preserve grows Item to upper bound iIndex, leaving
                                        ' slot 0 and the slots of skipped rules empty. Count is
                                        ' not lowered, so when trailing rules are skipped, Item's
                                        ' upper bound stays below Count.
                                        ReDim Preserve .Branding.NewName.Item(iIndex)
                                        With .Branding.NewName.Item(iIndex)
                                            .Pattern = sPattern
                                            .ReplaceStr = sReplaceStr
                                            .ReplaceWith = sReplaceWith
                                        End With
                                    End If
                                End If
                            End If
                        End If
                    Next iIndex
                End If
                '
            End With

        Catch ex As Exception
            ' Any exception ends the setup at that step and is reported under this class and
            ' method name. Values already stored in ec are kept.
            Call SystemWarning(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Returns True when RegFind returned True, and in that case overwrites Value with
    ''' DefaultValue. On False, Value is left as RegFind left it, so callers read True as "default
    ''' used".
    ''' </summary>
    Public Function SystemBrandingFind(ByRef Key As String, ByRef Value As String, ByRef DefaultValue As String) As Boolean

        If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgInstall\Branding\", Key, Value) Then
            SystemBrandingFind = True
            Value = DefaultValue
        Else
            SystemBrandingFind = False
        End If

    End Function

    ''' <summary>
    ''' Same contract as SystemBrandingFind, reading from the Rename subkey beneath the branding
    ''' key.
    ''' </summary>
    Public Function SystemBrandingRenameFind(ByRef Key As String, ByRef Value As String, ByRef DefaultValue As String) As Boolean

        If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, "Software\Vision\LsAgInstall\Branding\Rename", Key, Value) Then
            SystemBrandingRenameFind = True
            Value = DefaultValue
        Else
            SystemBrandingRenameFind = False
        End If

    End Function

    ''' <summary>
    ''' Stores one module's visibility flag in ec.AppModulesVisible, indexed by ModuleType.
    ''' </summary>
    Public Sub SystemAppModulesFind(ByRef ModuleType As csEngineConstants.LS_APP_MODULE_VISIBLE, ByRef ModuleKey As String, Optional ByVal DefaultValue As Boolean = True)

        Dim sModuleTypeSubKey As String
        Dim sActualOrder As String = ""

        ' Enum values of 80 and above are looked up under the Application subkey and lower ones
        ' under Module; for example, a value of 85 reads ModuleKey under Application\.
        If ModuleType >= 80 Then
            sModuleTypeSubKey = "Software\Vision\LsAgInstall\Application\"
        Else
            sModuleTypeSubKey = "Software\Vision\LsAgInstall\Module\"
        End If

        Dim bResult As Boolean
        ' As with the branding helpers, a True result from RegFind is the fallback case and takes
        ' DefaultValue.
        If RegFind(LS_WIN_REG_HKEY_LOCAL_MACHINE, sModuleTypeSubKey, ModuleKey, sActualOrder) Then
            bResult = DefaultValue
        Else
            ' A value that was read but is blank also falls back to the default; anything else is
            ' tested with IsYes.
            If VB.Trim(sActualOrder) = "" Then
                bResult = DefaultValue
            Else
                bResult = IsYes(sActualOrder)
            End If
        End If

        ec.AppModulesVisible(ModuleType) = bResult

    End Sub


    ''' <summary>
    ''' When ec.Start is 0 nothing happens. Above 1, one share is released and the engine stays up,
    ''' and only at 1 or below is everything closed. Returns False on the early exits; after a full
    ''' teardown it returns True only if closing the Jet database or the log raised an error.
    ''' </summary>
    Public Function SystemShutdown(ByRef Application As csEngineConstants.LS_APPLICATION) As Boolean
        ' Check on multiple instances engine is wanted to be killed.
        If ec.Start = 0 Then Exit Function

        Call LogMessage("Shutdown", "")

        ' Example: Start 3 becomes 2 and the log reads "... engine 2". The next call brings it to
        ' 1, and the call after that runs the full teardown.
        Select Case ec.Start
            Case 1, Is < 1
                ' ok continue to shutdown complete
            Case Is > 1
                ec.Start = ec.Start - 1
                Call LogMessage("", "Shutdown one shared instance of engine " & CStr(ec.Start))
                Exit Function
        End Select

        ' These three releases run without a handler, so an exception from any of them leaves the
        ' function with Start unchanged.
        Call ConnectCloseAllAndClear()

        ' Clean up the session directory
        Call SessDirCleanUp()

        Call BlobTempDirectory(True)

        ec.Start = 0
        ec.ConnectionFailure = False

        ' Err is cleared so that the result reflects only errors from the two closes below. Resume
        ' Next lets the log close run even if the Jet close fails.
        Err.Clear()

        On Error Resume Next
        Call JetEngineDatabaseClose()

        Call LogCloseFile()

        SystemShutdown = Err.Number <> 0

    End Function

    ''' <summary>
    ''' Builds the user-facing text for a failed connection: the product, an optional sub-code, the
    ''' driver's message, and a checklist naming the current Windows user. For SQL Server in web
    ''' service mode it adds an extra support reference line.
    ''' </summary>
    Public Function SystemConnectionFailedMessage(ByVal ErrorMessage As String, ByVal ProductDesc As String, ByVal ProductSubCode As String, ByVal Engine As csEngineConstants.LS_CONNECTION) As String

        Dim sMessage As String = ""

        Try

            ' The sub-code is added in parentheses only when it is non-empty. For example, "Sales"
            ' with "" gives "...Fenteno Database Sales".
            sMessage = "Connection failed to the Fenteno Database " & ProductDesc & xif(ProductSubCode <> "", " (" & ProductSubCode & ")", "") & vbLf _
                     & ErrorMessage & vbLf & vbLf _
                     & "Please check the following" & vbLf _
                     & "1) The Database Server is up and running" & vbLf _
                     & "2) Connection details are valid eg server, database, user name and password" & vbLf _
                     & "3) The Windows User " & WindowsGetUserName() & " account has read/write permissions to this database."
            If Engine = csEngineConstants.LS_CONNECTION.IS_MSSQL Then
                If ec.WebServiceMode Then
                    sMessage &= vbLf & vbLf & "http://support.microsoft.com/?kbid=872905"
                End If
            End If

        Catch

        End Try

        ' Any exception above is swallowed, leaving sMessage as far as it was built, possibly
        ' empty. The result always ends with one extra line feed.
        SystemConnectionFailedMessage = sMessage & vbLf

    End Function

End Class

''' <summary>
''' One value file held in memory, keyed by its GUID. Clone uses MemberwiseClone, so the copy shares
''' the same FileImage array rather than holding its own bytes.
''' </summary>
Public Structure VbmBudgetWorkbookTransferValuesFile
    Implements System.ICloneable, IBackupAndRestoreable

    Public FileGuid As String
    Public FileImage As Byte()

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return Me.MemberwiseClone()

    End Function

    ''' <summary>
    ''' Only the GUID goes into the XML. The bytes go to "ValueFile_" &amp; FileGuid &amp; ".txt" in
    ''' WorkingFolder, which is the file Restore reads back for backups above version 2.
    ''' </summary>
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("FileGuid", FileGuid)
        SytarelMain.oNeedle.ByteArrayToFile(FileImage, WorkingFolder & System.IO.Path.DirectorySeparatorChar & "ValueFile_" & FileGuid & ".txt")

        Return True

    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        FileGuid = Reader.ReadElementString("FileGuid")

        Dim FileSize As Integer

        ' Versions 2 and below store a FileSize element followed by the base64 image inside the
        ' XML. The Read calls around it depend on that exact element order.
        If BackupVersion <= 2 Then
            'older backups hold the file image inline
            FileSize = CInt(Reader.ReadElementString("FileSize"))
            Reader.Read()
            ' The upper bound is FileSize - 1, so the array holds exactly FileSize bytes. For
            ' example, FileSize 10 gives indexes 0 to 9, and FileSize 0 gives an empty array.
            FileImage = New Byte(FileSize - 1) {}
            Try
                Reader.ReadBase64(FileImage, 0, FileSize)
            Catch ex As Exception
                ' Logs the expected size next to the allocated length, then fails the whole
                ' restore of this item.
                SytarelMain.oAgora.Debug.Warning("Unable to read File Image", FileGuid, CStr(FileSize), CStr(FileImage.Length), ex.Message)
                Return False
            End Try
            ' These two reads step past the inline image, so the caller continues from the node
            ' after this item.
            Reader.Read()
            Reader.Read()
        Else
            FileImage = SytarelMain.oNeedle.FileToByteArray(WorkingFolder & System.IO.Path.DirectorySeparatorChar & "ValueFile_" & FileGuid & ".txt")
        End If

        Return True

    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

End Structure

''' <summary>
''' Holds the two extension modules for one connection. The product-specific one is loaded only when
''' the configuration makes it mandatory. The generic one is always attempted. Active chooses
''' between them by the current post-transfer method.
''' </summary>
Public Class SytarelExtensionModuleFacade
    Implements IBackupAndRestoreable

    Private _ConnectionIndex As Integer

    Public Const Count As Integer = 2
    Public RestoreProduct As String

    Private _SytarelExtensionModuleFenteno As SytarelExtensionModuleBase
    Private _SytarelExtensionModuleGeneric As SytarelExtensionModuleBase
    Private _IsGEMForFentenoAppropriateVersion As Boolean = True  '<+V7.2+>
    Private _IsValid As Boolean = False

    Public ReadOnly Property Fenteno() As SytarelExtensionModuleBase
        Get
            Return _SytarelExtensionModuleFenteno
        End Get
    End Property
    Public ReadOnly Property Generic() As SytarelExtensionModuleBase
        Get
            Return _SytarelExtensionModuleGeneric
        End Get
    End Property

    ''' <summary>
    ''' Modules load in the constructor, so check IsValid straight after creating the facade.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)

        _ConnectionIndex = ConnectionIndex

        LoadSytarelExtensionModules()

    End Sub

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Private Sub LoadSytarelExtensionModules()
        Dim FentenoSytarelExtensionModuleLoadFilePath As String = ""
        Dim FentenoSytarelExtensionModuleWorkFileName As String

        ' Starts True and is cleared by any failure below. A product-specific failure does not
        ' stop the generic module from loading.
        _IsValid = True

        'if GEM For Fenteno is required then try to load it
        '---------------------------------------------------------------------
        If Connection.FentenoConfiguration.IsGEMForFentenoMandatory Then
            Try
                'create working folder for fenteno GEM if it doesn't exist
                Dim GEMForFentenoInstallationFolderPath = System.IO.Path.GetTempPath() & Connection.FentenoCode
                If Not IO.Directory.Exists(GEMForFentenoInstallationFolderPath) Then
                    IO.Directory.CreateDirectory(GEMForFentenoInstallationFolderPath)
                End If

                'get scratch copy of fenteno GEM
                FentenoSytarelExtensionModuleWorkFileName = GEMForFentenoInstallationFolderPath & "\Agora.SYTAREL.SytarelExtensionModule." & Connection.FentenoCode & ".dll"

                'get supported file Fenteno GEM
                If SytarelMain.oNeedle.Debug.DeveloperFile.GemForFentenoFolderOverride = "" Then
                    FentenoSytarelExtensionModuleLoadFilePath = Connection.FentenoConfiguration.PathConfigurationFolder & "\Agora.SYTAREL.SytarelExtensionModule." & Connection.FentenoCode & ".dll"
                Else
                    'replace FentenoProductCode because it may off home/root folder
                    FentenoSytarelExtensionModuleLoadFilePath = SytarelMain.oNeedle.Debug.DeveloperFile.GemForFentenoFolderOverride & "\Agora.SYTAREL.SytarelExtensionModule." & Connection.FentenoCode & ".dll"
                    ' Lets the override folder contain {FentenoProductCode}, which is filled with
                    ' the connection's code.
                    FentenoSytarelExtensionModuleLoadFilePath = FentenoSytarelExtensionModuleLoadFilePath.Replace("{FentenoProductCode}", Connection.FentenoCode)
                End If
                ' A failed copy is ignored. An earlier copy still in the working folder is loaded
                ' instead. If there is none, CreateInstanceFrom throws and the outer Catch marks
                ' the module as unusable.
                Try
                    'Copy the file so that it can be loaded and the original file replaced if necessary
                    System.IO.File.Copy(FentenoSytarelExtensionModuleLoadFilePath, FentenoSytarelExtensionModuleWorkFileName, True)
                Catch ex As Exception
                    'we tried so it's no big deal
                End Try

                'load using scratch copy of Fenteno GEM
                _SytarelExtensionModuleFenteno = DirectCast(Activator.CreateInstanceFrom(FentenoSytarelExtensionModuleWorkFileName, "Agora.SYTAREL.SytarelExtensionModule." & Connection.FentenoCode & ".Processor").Unwrap(), SytarelExtensionModuleBase)

                '<+V7.2+>
                'if we got an instance then lets test that we can initialise it
                If IsNothing(_SytarelExtensionModuleFenteno) Then
                    _IsGEMForFentenoAppropriateVersion = False
                End If

                If _IsGEMForFentenoAppropriateVersion Then

                    ' Context properties are assigned before Initialise is called on the module.
                    InitialiseSytarelExtensionModule(_SytarelExtensionModuleFenteno)

                    _SytarelExtensionModuleFenteno.Initialise()

                    SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()

                End If

                '</+V7.2+>
            Catch ex As Exception
                '<+V7.2+>
                '---------------------------------------------------------------------------------------------
                'mark as invalid
                _IsGEMForFentenoAppropriateVersion = False

                'write debug message
                SytarelMain.oNeedle.Debug.Diagnostic(SytarelMain.oNeedle.String.DebugMessageBuild(ex.Message, FentenoSytarelExtensionModuleLoadFilePath))

                '</+V7.2+>
            End Try

            '<+V7.2+>
            If Not _IsGEMForFentenoAppropriateVersion Then

                ' Shown once here, and again by Active each time the product-controlled method is
                ' requested.
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@FENTENO_BADVER", SytarelMain.ProjectDisplayName), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)

                _IsValid = False

            End If
            '</+V7.2+>
        End If


        'fall back to Generic SYTAREL Extension Module
        '---------------------------------------------------------------------
        Try
            'get Generic SYTAREL Extension Module
            If SytarelMain.oNeedle.Debug.DeveloperFile.GemForFentenoFolderOverride <> "" Then
                'substitute development folder
                FentenoSytarelExtensionModuleLoadFilePath = "C:\Renverex Source\Agora\DotNet2\Agora.Console\Console Applications\SYTAREL\SytarelExtensionModule\bin\Agora.SYTAREL.SytarelExtensionModule.SYTAREL.dll"
            Else
                'use the version from the installation folder
                FentenoSytarelExtensionModuleLoadFilePath = (System.AppDomain.CurrentDomain.BaseDirectory & "Agora.SYTAREL.SytarelExtensionModule.SYTAREL.dll")
            End If

            'load Generic SYTAREL Extension Module
            _SytarelExtensionModuleGeneric = DirectCast(Activator.CreateInstanceFrom(FentenoSytarelExtensionModuleLoadFilePath, "Agora.SYTAREL.SytarelExtensionModule.SYTAREL.Processor").Unwrap(), SytarelExtensionModuleBase)

            ' Only the context properties are set here; Initialise is not called on the generic
            ' module in this method.
            InitialiseSytarelExtensionModule(_SytarelExtensionModuleGeneric)

        Catch ex As Exception
            ' Logs the path of the generic module, since it was the last path assigned.
            SytarelMain.oAgora.Debug.Warning("Can't create SYTAREL Extension Module", ex.Message, FentenoSytarelExtensionModuleLoadFilePath)
            _IsValid = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing, after a message or a warning, when the selected module is not usable.
    ''' Callers must check for Nothing. The choice follows PostTransferMethodCurrentIndex.
    ''' </summary>
    Public ReadOnly Property Active() As SytarelExtensionModuleBase
        Get
            Dim FentenoConfigurationPostTransferMethod As FentenoConfigurationPostTransferMethod = Connection.FentenoConfiguration.PostTransferMethods(Connection.FentenoConfiguration.PostTransferMethodCurrentIndex)

            Select Case FentenoConfigurationPostTransferMethod.Style

                Case FentenoConfigurationPostTransferMethodStyle.SytarelControlled
                    Return _SytarelExtensionModuleGeneric

                Case FentenoConfigurationPostTransferMethodStyle.FentenoControlled
                    If _IsGEMForFentenoAppropriateVersion Then
                        Return _SytarelExtensionModuleFenteno
                    Else
                        SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@FENTENO_BADVER", SytarelMain.ProjectDisplayName), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
                        Return Nothing
                    End If

                Case Else
                    SytarelMain.oAgora.Debug.Warning("Unhandled PostTransferMethodStyle", Connection.FentenoConfiguration.PostTransferMethodCurrentIndex.ToString, Connection.FentenoConfiguration.ConvertFentenoConfigurationPostTransferMethodToString(FentenoConfigurationPostTransferMethod))

                    Return Nothing
            End Select

        End Get
    End Property

    ''' <summary>
    ''' ProductCode comes from FentenoProductCode, while file and type names use FentenoCode.
    ''' </summary>
    Private Sub InitialiseSytarelExtensionModule(ByVal Item As SytarelExtensionModuleBase)

        Item.ConnectionIndex = _ConnectionIndex
        Item.oNeedle = SytarelMain.oNeedle
        Item.oAgora = SytarelMain.oAgora
        Item.ProductCode = Connection.FentenoProductCode
        Item.ProjectClientGroup = "SYTAREL"

    End Sub

    Private ReadOnly Property GemForFentenoExists() As Boolean
        Get
            Return (Not _SytarelExtensionModuleFenteno Is Nothing)
        End Get
    End Property

    '=======================================================================================
    'IBackupAndRestoreable interface routines
    '=======================================================================================
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return "SytarelExtensionModules"
        End Get
    End Property

    ''' <summary>
    ''' Writes SytarelExtensionModules containing GemGeneric and then, when the product's module is loaded,
    ''' GemForFenteno. Restore expects
    ''' these names and this nesting.
    ''' </summary>
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        Writer.WriteStartElement("SytarelExtensionModules") 'open SytarelExtensionModules node

        'backup Generic GEM
        Writer.WriteStartElement("GemGeneric")
        _SytarelExtensionModuleGeneric.Persist(Writer, WorkingFolder)
        Writer.WriteEndElement() 'close GemGeneric node

        'backup FentenoGEM
        If GemForFentenoExists Then
            Writer.WriteStartElement("GemForFenteno")
            _SytarelExtensionModuleFenteno.Persist(Writer, WorkingFolder)
            Writer.WriteEndElement() 'close GemForFenteno node
        End If

        Writer.WriteEndElement() ' close SytarelExtensionModules node

        Return True

    End Function

    ''' <summary>
    ''' Both calls share one Try, so a failure in the generic module also skips the product-specific
    ''' InitialiseRestore. The error is only logged.
    ''' </summary>
    Public Sub InitialiseRestore()
        Try
            _SytarelExtensionModuleGeneric.InitialiseRestore()
            If GemForFentenoExists Then _SytarelExtensionModuleFenteno.InitialiseRestore()
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Error initialising restore", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads until the SytarelExtensionModules end element. Any other unexpected end element means the
    ''' reader has lost its place, and the restore fails.
    ''' </summary>
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        While Reader.Read()

            Select Case Reader.NodeType

                Case Xml.XmlNodeType.Element
                    Select Case Reader.Name
                        Case "SytarelExtensionModules"
                            'Start node, so don't do anything
                        Case "GemGeneric"
                            'read past start node to first Item node
                            Reader.Read()
                            'read past Id node
                            Reader.Read()

                            'restore Generic GEM data
                            If Not _SytarelExtensionModuleGeneric.Restore(Reader, BackupVersion, WorkingFolder) Then
                                Return False
                            End If

                        Case "GemForFenteno"

                            'read past start node to first Item node
                            Reader.Read()
                            'read past Id node
                            Reader.Read()

                            ' RestoreProduct must be set before Restore is called. When it is not
                            ' restorable, everything up to the end of SytarelExtensionModules is
                            ' skipped and the result is still True.
                            If Not GemForFentenoExists OrElse Not _SytarelExtensionModuleFenteno.IsRestorableProductCode(RestoreProduct) Then
                                'skip the Fenteno GEM data up to the end of the SytarelExtensionModules node
                                Do While Reader.Read()
                                    If Reader.NodeType = Xml.XmlNodeType.EndElement AndAlso Reader.Name = "SytarelExtensionModules" Then
                                        Exit Do
                                    End If
                                Loop
                                Return True
                            End If

                            ' restore Fenteno GEM data
                            If Not _SytarelExtensionModuleFenteno.Restore(Reader, BackupVersion, WorkingFolder) Then
                                Return False
                            End If

                    End Select

                Case Xml.XmlNodeType.EndElement
                    Select Case Reader.Name
                        Case "SytarelExtensionModules"
                            ' loop complete
                            Exit While
                        Case "GemGeneric"

                        Case "GemForFenteno"

                        Case Else
                            SytarelMain.oAgora.Debug.Warning("Unhandled node name.  Read too far?", Reader.Name, Reader.NodeType.ToString)
                            Return False
                    End Select


            End Select

        End While

        Return True

    End Function

    ''' <summary>
    ''' After Finish, Generic and Fenteno return Nothing.
    ''' </summary>
    Public Sub Finish()
        _SytarelExtensionModuleGeneric.Finish()
        _SytarelExtensionModuleGeneric = Nothing

        If GemForFentenoExists Then _SytarelExtensionModuleFenteno.Finish()
        _SytarelExtensionModuleFenteno = Nothing
    End Sub

    '<+V7.2+>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return _IsValid
        End Get
    End Property
    '</+V7.2+>

End Class

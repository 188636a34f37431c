' Holds one product's Sytarel settings (storage location, transfer style, post-transfer methods
' and version control) in a private data object that every public property reads and writes
' through. The public constructor derives the configuration folder and file from the product's
' directory and then applies the Initialise defaults. Save writes the settings as XML through
' Persist and packs that file into a password-protected .vgc archive. Load unpacks the archive,
' restores a fresh instance through Restore and adopts its data. Persist and Restore must write
' and read the same elements in the same order.
Imports Agora.Needle
Imports Xceed.Zip
Imports System.Xml

Public Class FentenoConfiguration
    Implements IXmlSerialisable
    Implements ICloneable


    ''' <summary>
    ''' All state lives in this one object, so Clone only has to deep-copy it, and Load replaces it
    ''' as a whole.
    ''' </summary>
    Private Data As New SystemConfigurationData
    ''' <summary>
    ''' Save writes this as the Version attribute of the file; Load passes the value it reads to
    ''' Restore, which hands it on to each post-transfer method's Restore.
    ''' </summary>
    Public Const VersionSupported As Integer = 2

    Public Property FentenoCode() As String
        Get
            Return Data.FentenoCode
        End Get
        Set(ByVal value As String)
            Data.FentenoCode = value
        End Set
    End Property

    Public Property PathConfigurationFolder() As String
        Get
            Return Data.PathConfigurationFolder
        End Get
        Set(ByVal value As String)
            Data.PathConfigurationFolder = value
        End Set
    End Property
    Public Property PathConfigurationFile() As String
        Get
            Return Data.PathConfigurationFile
        End Get
        Set(ByVal value As String)
            Data.PathConfigurationFile = value
        End Set
    End Property

    ''' <summary>
    ''' Storage location and transfer style each have an allowed, a default and a current value.
    ''' Persist writes only the allowed and default values, so the current ones are not saved.
    ''' </summary>
    Public Property StorageLocationAllowed() As FentenoConfigurationStorageLocation
        Get
            Return Data.StorageLocationAllowed
        End Get
        Set(ByVal value As FentenoConfigurationStorageLocation)
            Data.StorageLocationAllowed = value
        End Set
    End Property
    Public Property StorageLocationDefault() As FentenoConfigurationStorageLocation
        Get
            Return Data.StorageLocationDefault
        End Get
        Set(ByVal value As FentenoConfigurationStorageLocation)
            Data.StorageLocationDefault = value
        End Set
    End Property
    Public Property StorageLocationCurrent() As FentenoConfigurationStorageLocation
        Get
            Return Data.StorageLocationCurrent
        End Get
        Set(ByVal value As FentenoConfigurationStorageLocation)
            Data.StorageLocationCurrent = value
        End Set
    End Property

    ''' <summary>
    ''' Treated as a set of flags: Initialise combines two styles with Or, and
    ''' IsGEMForFentenoMandatory tests one of them with And.
    ''' </summary>
    Public Property TransferStyleAllowed() As FentenoConfigurationTransferStyle
        Get
            Return Data.TransferStyleAllowed
        End Get
        Set(ByVal value As FentenoConfigurationTransferStyle)
            Data.TransferStyleAllowed = value
        End Set
    End Property
    Public Property TransferStyleDefault() As FentenoConfigurationTransferStyle
        Get
            Return Data.TransferStyleDefault
        End Get
        Set(ByVal value As FentenoConfigurationTransferStyle)
            Data.TransferStyleDefault = value
        End Set
    End Property
    Public Property TransferStyleCurrent() As FentenoConfigurationTransferStyle
        Get
            Return Data.TransferStyleCurrent
        End Get
        Set(ByVal value As FentenoConfigurationTransferStyle)
            Data.TransferStyleCurrent = value
        End Set
    End Property

    Public Property PostTransferMethods() As List(Of FentenoConfigurationPostTransferMethod)
        Get
            Return Data.PostTransferMethods
        End Get
        Set(ByVal value As List(Of FentenoConfigurationPostTransferMethod))
            Data.PostTransferMethods = value
        End Set
    End Property
    ''' <summary>
    ''' Zero-based index into PostTransferMethods; nothing in this class checks it against the
    ''' list's count.
    ''' </summary>
    Public Property PostTransferMethodDefaultIndex() As Integer
        Get
            Return Data.PostTransferMethodDefaultIndex
        End Get
        Set(ByVal value As Integer)
            Data.PostTransferMethodDefaultIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Persist does not write this value, so after Load it holds 0, the value a newly created data
    ''' object starts with.
    ''' </summary>
    Public Property PostTransferMethodCurrentIndex() As Integer
        Get
            Return Data.PostTransferMethodCurrentIndex
        End Get
        Set(ByVal value As Integer)
            Data.PostTransferMethodCurrentIndex = value
        End Set
    End Property

    Public Property IsVersionControlAllowed() As Boolean
        Get
            Return Data.IsVersionControlAllowed
        End Get
        Set(ByVal value As Boolean)
            Data.IsVersionControlAllowed = value
        End Set
    End Property
    Public Property TransferMethod() As FentenoConfigurationTransferMethod
        Get
            Return Data.TransferMethod
        End Get
        Set(ByVal value As FentenoConfigurationTransferMethod)
            Data.TransferMethod = value
        End Set
    End Property

    ''' <summary>
    ''' True only when the allowed styles include the SytarelExtensionModule flag and at least one
    ''' post-transfer method is FentenoControlled. The defaults from Initialise give False,
    ''' since all four methods there are SytarelControlled.
    ''' </summary>
    Public ReadOnly Property IsGEMForFentenoMandatory() As Boolean
        Get
            ' With the Initialise defaults, SytarelExtensionModule Or DirectlyFromDataSend passes
            ' this test, so the result then depends only on the method styles.
            If (Data.TransferStyleAllowed And FentenoConfigurationTransferStyle.SytarelExtensionModule) <> 0 Then
                For MethodIndex As Integer = 0 To Data.PostTransferMethods.Count - 1
                    If Data.PostTransferMethods(MethodIndex).Style = FentenoConfigurationPostTransferMethodStyle.FentenoControlled Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Sets defaults. It does not touch FentenoCode, the paths, TransferMethod or the Current
    ''' fields.
    ''' </summary>
    Public Sub Initialise()

        ' Storage Location
        Data.StorageLocationAllowed = FentenoConfigurationStorageLocation.InConnectionDatabase
        Data.StorageLocationDefault = FentenoConfigurationStorageLocation.InConnectionDatabase

        ' Transfer Style
        Data.TransferStyleAllowed = FentenoConfigurationTransferStyle.SytarelExtensionModule Or FentenoConfigurationTransferStyle.DirectlyFromDataSend
        Data.TransferStyleDefault = FentenoConfigurationTransferStyle.DirectlyFromDataSend

        ' Post-Transfer Methods...
        Data.PostTransferMethods = New List(Of FentenoConfigurationPostTransferMethod)
        ' The methods are added in a fixed order: None, RollOverOldBalance,
        ' RollOverNewBalance, MetByFenteno. Default and current indexes point into this list,
        ' so reordering it changes what a saved index means.
        Dim PostTransferMethod As FentenoConfigurationPostTransferMethod = Nothing

        ' None
        PostTransferMethod = New FentenoConfigurationPostTransferMethod
        PostTransferMethod.Style = FentenoConfigurationPostTransferMethodStyle.SytarelControlled
        PostTransferMethod.Value = FentenoConfigurationPostTransferMethodValue.None
        PostTransferMethod.IsAllowed = True
        Data.PostTransferMethods.Add(PostTransferMethod)

        ' Rollover Old Balance
        PostTransferMethod = New FentenoConfigurationPostTransferMethod
        PostTransferMethod.Style = FentenoConfigurationPostTransferMethodStyle.SytarelControlled
        PostTransferMethod.Value = FentenoConfigurationPostTransferMethodValue.RollOverOldBalance
        PostTransferMethod.IsAllowed = False
        Data.PostTransferMethods.Add(PostTransferMethod)

        ' Rollover New Balance
        PostTransferMethod = New FentenoConfigurationPostTransferMethod
        PostTransferMethod.Style = FentenoConfigurationPostTransferMethodStyle.SytarelControlled
        PostTransferMethod.Value = FentenoConfigurationPostTransferMethodValue.RollOverNewBalance
        PostTransferMethod.IsAllowed = False
        PostTransferMethod.IsWorkbookOptionsAvailable = True
        Data.PostTransferMethods.Add(PostTransferMethod)

        ' Met By Fenteno
        PostTransferMethod = New FentenoConfigurationPostTransferMethod
        PostTransferMethod.Style = FentenoConfigurationPostTransferMethodStyle.SytarelControlled
        PostTransferMethod.Value = FentenoConfigurationPostTransferMethodValue.MetByFenteno
        PostTransferMethod.IsAllowed = False
        Data.PostTransferMethods.Add(PostTransferMethod)

        ' Set Default Post-Transfer Index
        Data.PostTransferMethodDefaultIndex = 0

        ' Set Version Control Allowed Default
        Data.IsVersionControlAllowed = False

    End Sub

    ''' <summary>
    ''' Load uses this constructor for the instance it restores into. It applies the defaults but
    ''' sets no code or paths; Load copies the paths from the current instance.
    ''' </summary>
    Private Sub New()
        Initialise()
    End Sub

    Public Sub New(ByVal FentenoCode As String)

        Data.FentenoCode = FentenoCode

        ' Set Paths
        SytarelMain.oAgora.Direct.LocalClient.Alchemy.Product.Find(Data.FentenoCode)
        ' The product is looked up by code before its directory is read, and the paths derived
        ' below depend on that order.
        Data.PathConfigurationFolder = SytarelMain.oAgora.Direct.LocalClient.Alchemy.Product.AlchemyDirectory()
        ' The backslash is added only when missing. Both "C:\Prod" and "C:\Prod\" give
        ' "C:\Prod\Sytarel" and then "C:\Prod\Sytarel\Configuration.vgc".
        If Data.PathConfigurationFolder.EndsWith("\") = False Then Data.PathConfigurationFolder &= "\"
        Data.PathConfigurationFolder &= "Sytarel"

        Data.PathConfigurationFile = Data.PathConfigurationFolder & "\" & "Configuration.vgc"

        ' Set default configuration options.
        Initialise()

    End Sub

    Public Sub Persist(ByVal Writer As XmlTextWriter) Implements IXmlSerialisable.Persist
        ' Writes elements in the exact order Restore reads them. The paths and the Current fields
        ' are not written.
        Writer.WriteStartElement("Configuration")

        Writer.WriteElementString("FentenoCode", FentenoCode)
        Writer.WriteElementString("IsVersionControlAllowed", IsVersionControlAllowed)
        ' Enums are stored as their integer values, so renumbering an enum changes what existing
        ' files mean.
        Writer.WriteElementString("TransferMethod", CInt(TransferMethod).ToString)
        Writer.WriteElementString("StorageLocationAllowed", CInt(StorageLocationAllowed).ToString)
        Writer.WriteElementString("StorageLocationDefault", CInt(StorageLocationDefault).ToString)
        Writer.WriteElementString("TransferStyleAllowed", CInt(TransferStyleAllowed).ToString)
        Writer.WriteElementString("TransferStyleDefault", CInt(TransferStyleDefault).ToString)

        Writer.WriteStartElement("PostTransferMethods")
        ' Restore reads the count with GetAttribute(0), so Count must stay the first attribute of
        ' this element.
        Writer.WriteAttributeString("Count", PostTransferMethods.Count.ToString)
        For ItemIndex As Integer = 0 To PostTransferMethods.Count - 1
            ' Each method writes its own content inside an Item wrapper. Restore consumes the
            ' wrapper around its call to the method's Restore.
            Writer.WriteStartElement("Item")
            PostTransferMethods(ItemIndex).Persist(Writer)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()

        Writer.WriteElementString("PostTransferMethodDefaultIndex", PostTransferMethodDefaultIndex.ToString)

        Writer.WriteEndElement()

    End Sub

    Public Sub Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer) Implements IXmlSerialisable.Restore

        On Error Resume Next
        Reader.ReadStartElement("Configuration")

        Me.FentenoCode = Reader.ReadElementString("FentenoCode")
        ' Persist writes the Boolean in its VB string form ("True" or "False"), which converts
        ' back implicitly here.
        Me.IsVersionControlAllowed = Reader.ReadElementString("IsVersionControlAllowed")
        Me.TransferMethod = CInt(Reader.ReadElementString("TransferMethod"))
        Me.StorageLocationAllowed = CType(CInt(Reader.ReadElementString("StorageLocationAllowed")), FentenoConfigurationStorageLocation)
        Me.StorageLocationDefault = CType(CInt(Reader.ReadElementString("StorageLocationDefault")), FentenoConfigurationStorageLocation)
        Me.TransferStyleAllowed = CType(CInt(Reader.ReadElementString("TransferStyleAllowed")), FentenoConfigurationTransferStyle)
        Me.TransferStyleDefault = CType(CInt(Reader.ReadElementString("TransferStyleDefault")), FentenoConfigurationTransferStyle)

        ' Post-Transfer Methods
        Reader.Read()
        ' The preceding Read moves onto the PostTransferMethods element so that Count can be read.
        ' These raw Read calls step from node to node, so they assume the node sequence Persist
        ' produces.
        Dim MethodCount As Integer = CInt(Reader.GetAttribute(0))
        Reader.Read() : Reader.Read()
        Dim Method As FentenoConfigurationPostTransferMethod = Nothing
        Dim Methods As New List(Of FentenoConfigurationPostTransferMethod)
        For MethodIndex As Integer = 0 To MethodCount - 1
            Reader.ReadStartElement("Item")
            Method = New FentenoConfigurationPostTransferMethod
            Method.Restore(Reader, BackupVersion)
            Methods.Add(Method)
            Reader.ReadEndElement() : Reader.Read()
        Next
        ' With no items, XmlTextWriter writes a self-closing PostTransferMethods element, which
        ' has no end tag to consume.
        If MethodCount <> 0 Then Reader.ReadEndElement()
        ' The list is replaced as a whole, so the four defaults from Initialise do not survive a
        ' restore.
        Me.PostTransferMethods = Methods

        ' Post Transfer Current
        Reader.ReadEndElement()
        ' The text is converted to the index implicitly; the current index is not in the file.
        Me.PostTransferMethodDefaultIndex = Reader.ReadElementString("PostTransferMethodDefaultIndex")

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' MemberwiseClone alone would leave both instances sharing one Data object. Swapping in
        ' Data's deep copy keeps edits to the clone from reaching the original.
        Dim ReturnVal As Object = MemberwiseClone()
        DirectCast(ReturnVal, FentenoConfiguration).Data = DirectCast(Data.Clone(), SystemConfigurationData)

        Return ReturnVal

    End Function

    ''' <summary>
    ''' Also compares the paths and the Current fields, which are never saved, so two configurations
    ''' with identical file content can still compare unequal. A Nothing argument throws instead of
    ''' returning False.
    ''' </summary>
    Public Overloads Function Equals(ByVal o As FentenoConfiguration) As Boolean

        If Me.Data.FentenoCode <> o.Data.FentenoCode Then Return False
        If Me.Data.IsVersionControlAllowed <> o.Data.IsVersionControlAllowed Then Return False

        If Me.Data.PathConfigurationFolder <> o.Data.PathConfigurationFolder Then Return False
        If Me.Data.PathConfigurationFile <> o.Data.PathConfigurationFile Then Return False

        If Me.TransferMethod <> o.TransferMethod Then Return False
        If Me.Data.StorageLocationAllowed <> o.Data.StorageLocationAllowed Then Return False
        If Me.Data.StorageLocationDefault <> o.Data.StorageLocationDefault Then Return False
        If Me.Data.StorageLocationCurrent <> o.Data.StorageLocationCurrent Then Return False

        If Me.Data.TransferStyleAllowed <> o.Data.TransferStyleAllowed Then Return False
        If Me.Data.TransferStyleDefault <> o.Data.TransferStyleDefault Then Return False
        If Me.Data.TransferStyleCurrent <> o.Data.TransferStyleCurrent Then Return False

        ' Counts are compared first so the indexed loop cannot run past the end of the other list.
        If Me.Data.PostTransferMethods.Count <> o.Data.PostTransferMethods.Count Then Return False
        For ItemIndex As Integer = 0 To Me.Data.PostTransferMethods.Count - 1
            If Me.Data.PostTransferMethods(ItemIndex).Equals(o.Data.PostTransferMethods(ItemIndex)) = False Then Return False
        Next

        If Me.Data.PostTransferMethodDefaultIndex <> o.Data.PostTransferMethodDefaultIndex Then Return False
        If Me.Data.PostTransferMethodCurrentIndex <> o.Data.PostTransferMethodCurrentIndex Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Unpacks the .vgc archive into a plain .xml beside it, reads that, deletes it and
    ''' replaces Data. For example "...\Sytarel\Configuration.vgc" is unpacked to
    ''' "...\Sytarel\Configuration.xml".
    ''' </summary>
    Public Sub Load()

        Dim NewFentenoConfiguration As FentenoConfiguration = Nothing
        Dim Version As Integer

        ' Both names are rebuilt from the configuration file path, so whatever extension that path
        ' has, the archive is read as .vgc and the unpacked file as .xml.
        Dim ConfigurationFileNew As String = IO.Path.GetDirectoryName(Data.PathConfigurationFile) & IO.Path.DirectorySeparatorChar & _
                                                        IO.Path.GetFileNameWithoutExtension(Data.PathConfigurationFile) & ".xml"
        Dim ConfigurationFile As String = IO.Path.GetDirectoryName(Data.PathConfigurationFile) & IO.Path.DirectorySeparatorChar & _
                                                        IO.Path.GetFileNameWithoutExtension(Data.PathConfigurationFile) & ".vgc"


        ' Unpack Compressed File.
        Dim ArchiveName As String = ConfigurationFile
        Dim DestinationFolder As String = IO.Path.GetDirectoryName(Data.PathConfigurationFile)
        Dim Password As String = "<ZIP_PASSWORD>"
        Dim RestoreFolders As Boolean = True
        Dim CreateMissingFolders As Boolean = False
        Dim OverwriteExistingFiles As Boolean = False
        Dim RestoredFiles As String() = New String() {IO.Path.GetFileNameWithoutExtension(Data.PathConfigurationFile) & ".xml"}
        ' Extracts into the configuration folder, where the XmlTextReader below opens the .xml.
        QuickZip.Unzip(ArchiveName, DestinationFolder, Password, RestoreFolders, CreateMissingFolders, OverwriteExistingFiles, RestoredFiles)

        ' Create XMLTextReader and restore environment.
        Dim Reader As New XmlTextReader(ConfigurationFileNew)
        ' Scans for the FentenoConfiguration root element. Its first attribute is the Version that
        ' Save wrote, and that value is passed to Restore.
        Try
            While Reader.Read()
                If Reader.NodeType = XmlNodeType.Element Then
                    Select Case Reader.Name
                        Case "FentenoConfiguration"
                            ' Restoring into a fresh instance means this instance never holds
                            ' half-restored values. It either takes the new data or, on an
                            ' exception, an empty data object.
                            NewFentenoConfiguration = New FentenoConfiguration
                            Version = Reader.GetAttribute(0)

                            ' The file holds no paths, so the new instance takes them from this
                            ' one.
                            NewFentenoConfiguration.Data.PathConfigurationFile = Me.Data.PathConfigurationFile
                            NewFentenoConfiguration.Data.PathConfigurationFolder = Me.Data.PathConfigurationFolder

                            ' Moves off the root element before Restore looks for Configuration.
                            Reader.Read() : Reader.Read()
                            NewFentenoConfiguration.Restore(Reader, Version)
                    End Select
                End If
            End While
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            ' On any exception the data is reset to an empty object. This also clears both paths
            ' and leaves PostTransferMethods as Nothing.
            Me.Data = New SystemConfigurationData
            NewFentenoConfiguration = Nothing
        End Try
        Reader.Close()
        ' The unpacked XML is deleted whether or not reading threw, which leaves only the archive
        ' on disk.
        IO.File.Delete(ConfigurationFileNew)

        ' If no FentenoConfiguration element was found, Data stays as it was.
        If NewFentenoConfiguration IsNot Nothing Then Me.Data = NewFentenoConfiguration.Data

    End Sub

    Public Function Save() As Boolean

        Dim Writer As System.Xml.XmlTextWriter = Nothing
        Dim IsXmlWritten As Boolean = False

        ' Creates the folder if it is missing; an existing folder is left as it is.
        IO.Directory.CreateDirectory(Data.PathConfigurationFolder)

        Dim ConfigurationFileNew As String = IO.Path.GetDirectoryName(Data.PathConfigurationFile) & IO.Path.DirectorySeparatorChar & _
                                            IO.Path.GetFileNameWithoutExtension(Data.PathConfigurationFile) & ".xml"
        Dim ConfigurationFile As String = IO.Path.GetDirectoryName(Data.PathConfigurationFile) & IO.Path.DirectorySeparatorChar & _
                                            IO.Path.GetFileNameWithoutExtension(Data.PathConfigurationFile) & ".vgc"

        Try
            ' The XML is first written to a plain .xml file beside the archive and zipped
            ' afterwards.
            Writer = New System.Xml.XmlTextWriter(ConfigurationFileNew, System.Text.Encoding.Unicode)
            Writer.WriteStartDocument()
            Writer.Formatting = System.Xml.Formatting.Indented
            Writer.WriteComment("SYTAREL Fenteno Configuration File")
            Writer.WriteComment("Developed by Alex Sample 12/8/2005")

            ' Start off the storeroom configuration data
            Writer.WriteStartElement("FentenoConfiguration")
            ' Version must stay the first attribute, because Load reads it with GetAttribute(0).
            Writer.WriteAttributeString("Version", VersionSupported.ToString)
            ' A 14-digit local timestamp running from year down to seconds; Load does not read it.
            Writer.WriteAttributeString("GenerationDate", Now.ToString("yyyyMMddHHmmss"))

            ' Write Fenteno Configuration Information.
            Persist(Writer)

            Writer.WriteEndDocument()
            ' The writer is closed before zipping so that the file is complete and no longer held
            ' open.
            Writer.Close()
            IsXmlWritten = True

            IO.File.Delete(ConfigurationFile)
            QuickZip.Zip(ConfigurationFile, _
                            "<ZIP_PASSWORD>", _
                            True, _
                            False, _
                            False, _
                            New String() {ConfigurationFileNew})
            ' After a successful save, only the archive remains on disk.
            IO.File.Delete(ConfigurationFileNew)
        Catch ex As Exception

            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@FAILED_WRITE"), "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand, Nothing)
            SytarelMain.oNeedle.Debug.Diagnostic(ex.Message)
            ' Writer is Nothing if its constructor failed; the inner Try ignores that error and
            ' any other error from Close.
            Try
                Writer.Close()
            Catch
            End Try

            IO.File.Delete(ConfigurationFileNew)
            If IsXmlWritten Then IO.File.Delete(Data.PathConfigurationFile)

            Return True

        End Try


        Return False

    End Function

    Public Function ConvertFentenoConfigurationStorageLocationToString(ByVal Item As FentenoConfigurationStorageLocation) As String

        ' Only InConnectionDatabase has a text; any other location gives an empty string.
        Select Case Item
            Case FentenoConfigurationStorageLocation.InConnectionDatabase
                Return SytarelMain.oAgora.Translate("@CONN_INDB")
            Case Else
                Return ""
        End Select

    End Function
    ''' <summary>
    ''' Only single flags are matched. A combined value such as SytarelExtensionModule Or
    ''' DirectlyFromDataSend gives an empty string.
    ''' </summary>
    Public Function ConvertFentenoConfigurationTransferStyleToString(ByVal Item As FentenoConfigurationTransferStyle) As String

        Select Case Item
            Case FentenoConfigurationTransferStyle.SytarelExtensionModule
                Return SytarelMain.oAgora.Translate("@GEM_USING")
            Case FentenoConfigurationTransferStyle.DirectlyFromDataSend
                Return SytarelMain.oAgora.Translate("@DATASEND_DIREC")
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' SytarelControlled methods map their Value to fixed text. FentenoControlled methods use their
    ''' own Name as the translation key. Any other style or value gives an empty string.
    ''' </summary>
    Public Function ConvertFentenoConfigurationPostTransferMethodToString(ByVal Item As FentenoConfigurationPostTransferMethod) As String

        Select Case Item.Style

            Case FentenoConfigurationPostTransferMethodStyle.SytarelControlled
                Select Case Item.Value
                    Case FentenoConfigurationPostTransferMethodValue.None
                        Return SytarelMain.oAgora.Translate("@NONE")
                    Case FentenoConfigurationPostTransferMethodValue.RollOverOldBalance
                        Return SytarelMain.oAgora.Translate("@BGT_BALOLD")
                    Case FentenoConfigurationPostTransferMethodValue.RollOverNewBalance
                        Return SytarelMain.oAgora.Translate("@BGT_BALNEW")
                    Case FentenoConfigurationPostTransferMethodValue.MetByFenteno
                        Return SytarelMain.oAgora.Translate("@BGT_BALCONS")
                End Select

            Case FentenoConfigurationPostTransferMethodStyle.FentenoControlled
                Return SytarelMain.oAgora.Translate(Item.Name)

        End Select

        Return ""

    End Function

    ''' <summary>
    ''' Private field holder behind every public property of the outer class; Clone and Load replace
    ''' it as a whole.
    ''' </summary>
    Private Class SystemConfigurationData
        Implements ICloneable

        Public FentenoCode As String

        Public PathConfigurationFolder As String
        Public PathConfigurationFile As String

        Public TransferMethod As FentenoConfigurationTransferMethod

        Public StorageLocationAllowed As FentenoConfigurationStorageLocation
        Public StorageLocationDefault As FentenoConfigurationStorageLocation
        Public StorageLocationCurrent As FentenoConfigurationStorageLocation

        Public TransferStyleAllowed As FentenoConfigurationTransferStyle
        Public TransferStyleDefault As FentenoConfigurationTransferStyle
        Public TransferStyleCurrent As FentenoConfigurationTransferStyle

        Public PostTransferMethods As List(Of FentenoConfigurationPostTransferMethod)
        Public PostTransferMethodDefaultIndex As Integer
        Public PostTransferMethodCurrentIndex As Integer

        Public IsVersionControlAllowed As Boolean

        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' MemberwiseClone copies the strings, enums, indexes and Boolean directly. Only the
            ' list needs a new instance with each method cloned; otherwise both copies would share
            ' and edit the same method objects. PostTransferMethods must not be Nothing here.
            Dim ReturnVal As Object = MemberwiseClone()
            Dim TypedReturnVal As SystemConfigurationData = DirectCast(ReturnVal, SystemConfigurationData)

            TypedReturnVal.PostTransferMethods = New List(Of FentenoConfigurationPostTransferMethod)
            For MethodIndex As Integer = 0 To PostTransferMethods.Count - 1
                TypedReturnVal.PostTransferMethods.Add(DirectCast(PostTransferMethods(MethodIndex).Clone(), FentenoConfigurationPostTransferMethod))
            Next

            Return ReturnVal

        End Function

    End Class

End Class

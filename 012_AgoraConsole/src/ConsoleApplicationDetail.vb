Option Strict On
Option Explicit On

Imports Agora.Needle
Imports System.IO
Imports System.Xml
Imports System.Text

''' <summary>
''' Defines behaviour and configuration associated with items handled on console.
''' Objects of this type do not contain configuration information, but rather, link to DLLs. 
''' Typically the DLL is referenced in the app.xml file that is read when the console starts.
''' Once the DLL is located the code uses the information it contains to load the application itself.
''' </summary>
Public Structure ConsoleApplicationDetail
    Implements IVisionConsoleSetupFileDetail, IXmlSerialisable, ICloneable

    ''' <summary>
    ''' The internal name of the name. This is required to be unique, and allows the program to choose
    ''' </summary>
    Public Property NameInternal() As String
        Get
            Return _NameInternal
        End Get
        Set(ByVal Value As String)
            _NameInternal = Value
        End Set
    End Property
    Private _NameInternal As String

    ''' <summary>
    ''' Gets or sets the location of the file that has the console application.
    ''' </summary>
    Public Property AssemblyFile() As String
        Get
            Return _AssemblyFile
        End Get
        Set(ByVal Value As String)
            _AssemblyFile = Value
        End Set
    End Property
    Private _AssemblyFile As String

    ''' <summary>
    ''' The location of the type when it is created.
    ''' </summary>
    Public Property TypeName() As String
        Get
            Return _TypeName
        End Get
        Set(ByVal Value As String)
            _TypeName = Value
        End Set
    End Property
    Private _TypeName As String


    ''' <summary>
    ''' Get or sets the localised name that is displayed with it in the ConsoleTree. 
    ''' Set it when the new type is created to aid with quick translation.
    ''' </summary>
    Public Property ConsoleTreeDisplayName() As String
        Get
            Return _ConsoleTreeDisplayName
        End Get
        Set(ByVal Value As String)
            _ConsoleTreeDisplayName = Value
        End Set
    End Property
    Private _ConsoleTreeDisplayName As String

    ''' <summary>
    ''' The name of the file containing the icon.
    ''' </summary>
    ''' <remarks>The icon file is extracted into icon by the handling code.</remarks>
    Public Property ConsoleTreeIconFile() As String
        Get
            Return _ConsoleTreeIconFile
        End Get
        Set(ByVal Value As String)
            _ConsoleTreeIconFile = Value
        End Set
    End Property
    Private _ConsoleTreeIconFile As String

    ''' <summary>
    ''' Through the interface, every member is read-only. Values can only be changed through the
    ''' public properties of this structure.
    ''' </summary>
    Private ReadOnly Property IVisionConsoleSetupFileDetail_AssemblyFile() As String Implements IVisionConsoleSetupFileDetail.AssemblyFile
        Get
            Return _AssemblyFile
        End Get
    End Property

    Private ReadOnly Property IVisionConsoleSetupFileDetail_ConsoleTreeDisplayName() As String Implements IVisionConsoleSetupFileDetail.ConsoleTreeDisplayName
        Get
            Return _ConsoleTreeDisplayName
        End Get
    End Property

    Private ReadOnly Property IVisionConsoleSetupFileDetail_ConsoleTreeIconFile() As String Implements IVisionConsoleSetupFileDetail.ConsoleTreeIconFile
        Get
            Return _ConsoleTreeIconFile
        End Get
    End Property

    Private ReadOnly Property IVisionConsoleSetupFileDetail_NameInternal() As String Implements IVisionConsoleSetupFileDetail.NameInternal
        Get
            Return _NameInternal
        End Get
    End Property

    Private ReadOnly Property IVisionConsoleSetupFileDetail_TypeName() As String Implements IVisionConsoleSetupFileDetail.TypeName
        Get
            Return _TypeName
        End Get
    End Property

    ''' <summary>
    ''' The paths have environment variables expanded and the display name is translated at copy
    ''' time. The stored values are therefore the expanded and translated forms. data must not be
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal data As IVisionConsoleSetupFileDetail)
        _NameInternal = data.NameInternal
        ' For example, "%ProgramFiles%\App\a.dll" is stored as the literal path. Persist then
        ' writes the expanded path, not the variable form.
        _AssemblyFile = Environment.ExpandEnvironmentVariables(data.AssemblyFile)
        _TypeName = data.TypeName
        _ConsoleTreeDisplayName = LsMain.oAgora.Translate(data.ConsoleTreeDisplayName)
        _ConsoleTreeIconFile = Environment.ExpandEnvironmentVariables(data.ConsoleTreeIconFile)
    End Sub

    Public Overrides Function ToString() As String
        Dim result As New Text.StringBuilder
        ' Each field goes on its own line as name, tab, value, for diagnostic output.
        result.Append("NameInternal:") : result.Append(vbTab) : result.Append(NameInternal) : result.Append(vbNewLine)
        result.Append("AssemblyFile:") : result.Append(vbTab) : result.Append(AssemblyFile) : result.Append(vbNewLine)
        result.Append("TypeName:") : result.Append(vbTab) : result.Append(TypeName) : result.Append(vbNewLine)
        result.Append("ConsoleTreeDisplayName:") : result.Append(vbTab) : result.Append(ConsoleTreeDisplayName) : result.Append(vbNewLine)
        result.Append("ConsoleTreeIconFile:") : result.Append(vbTab) : result.Append(ConsoleTreeIconFile) : result.Append(vbNewLine)
        Return result.ToString
    End Function

    ''' <summary>
    ''' The element order here must match the order in Restore, because Restore reads the elements
    ''' sequentially by name.
    ''' </summary>
    Public Sub Persist(ByVal Writer As System.Xml.XmlTextWriter) Implements Needle.IXmlSerialisable.Persist
        Writer.WriteStartElement("ConsoleApplicationDetail")

        Writer.WriteElementString("NameInternal", NameInternal)
        Writer.WriteElementString("AssemblyFile", AssemblyFile)
        Writer.WriteElementString("TypeName", TypeName)
        Writer.WriteElementString("ConsoleTreeDisplayName", ConsoleTreeDisplayName)
        Writer.WriteElementString("ConsoleTreeIconFile", ConsoleTreeIconFile)

        Writer.WriteEndElement()
    End Sub
    ''' <summary>
    ''' BackupVersion is not used, so every caller gets the same format.
    ''' </summary>
    Public Sub Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer) Implements Needle.IXmlSerialisable.Restore
        'Ensure needle initialised if running by itself
        LsMain.EnsureInitialised()

        ' The reader must be positioned on a ConsoleApplicationDetail start tag. Otherwise an
        ' XmlException is thrown.
        Reader.ReadStartElement("ConsoleApplicationDetail")

        ' A missing, extra or reordered child element throws here. That aborts the whole Read.
        _NameInternal = Reader.ReadElementString("NameInternal")
        _AssemblyFile = Environment.ExpandEnvironmentVariables(Reader.ReadElementString("AssemblyFile"))
        _TypeName = Reader.ReadElementString("TypeName")
        ' The display name is translated as it is loaded. A Persist after Restore therefore writes
        ' the translated text back to the file.
        _ConsoleTreeDisplayName = LsMain.oNeedle.Agora.Direct.Culture.TransMes(Reader.ReadElementString("ConsoleTreeDisplayName"))
        _ConsoleTreeIconFile = Environment.ExpandEnvironmentVariables(Reader.ReadElementString("ConsoleTreeIconFile"))

        ' This leaves the reader just past this element's end tag.
        Reader.ReadEndElement()
    End Sub
    ''' <summary>
    ''' Clones this structure
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' All members are strings, which are immutable, so this shallow copy shares nothing that
        ' can change.
        Return CType(Me.MemberwiseClone, ConsoleApplicationDetail)
    End Function

End Structure

Option Strict On

''' <summary>
''' The developer's switches from the debug file (see Debug): development and debug modes, whether
''' transactions are left out, and a folder that replaces the extension modules' folder. Every
''' switch is off, and the folder empty, unless the file sets it.
''' </summary>
Public Class DeveloperDebugFileDetail
    Implements IXmlSerialisable

    Public IsDevelopmentMode As Boolean
    Public IsDebugMode As Boolean
    Public IsTransactionsIgnore As Boolean
    Public GemForFentenoFolderOverride As String = ""

    ''' <summary>
    ''' Writes the element that Restore reads.
    ''' </summary>
    Public Sub Persist(ByVal Writer As System.Xml.XmlTextWriter) Implements IXmlSerialisable.Persist
        With Writer
            .WriteStartElement("DeveloperDebugFile")
            .WriteElementString("IsDevelopmentMode", IsDevelopmentMode.ToString)
            .WriteElementString("IsDebugMode", IsDebugMode.ToString)
            .WriteElementString("IsTransactionsIgnore", IsTransactionsIgnore.ToString)
            .WriteElementString("GemForFentenoFolderOverride", GemForFentenoFolderOverride)
            .WriteEndElement()
        End With
    End Sub

    ''' <summary>
    ''' Reads the children of the current element by name, in any order; an element left out keeps
    ''' its default.
    ''' </summary>
    Public Sub Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer) Implements IXmlSerialisable.Restore
        Reader.MoveToContent()
        If Reader.IsEmptyElement Then Exit Sub
        Dim Depth As Integer = Reader.Depth
        Reader.Read()
        Do While Not Reader.EOF AndAlso Reader.Depth > Depth
            If Reader.NodeType = Xml.XmlNodeType.Element Then
                Dim Name As String = Reader.Name
                Dim Value As String = Reader.ReadElementString()
                Select Case Name
                    Case "IsDevelopmentMode" : IsDevelopmentMode = CBool(Value)
                    Case "IsDebugMode" : IsDebugMode = CBool(Value)
                    Case "IsTransactionsIgnore" : IsTransactionsIgnore = CBool(Value)
                    Case "GemForFentenoFolderOverride" : GemForFentenoFolderOverride = Value
                End Select
            Else
                Reader.Read()
            End If
        Loop
    End Sub

End Class

' Holds one post-transfer method setting, with its style, value, name and two flags, and saves it
' to and loads it from XML as a flat run of child elements. Restore must read elements in exactly
' the order Persist writes them. The class also offers a shallow copy and a field-by-field
' comparison.
Imports System.Xml

Imports Agora.Needle

Public Class FentenoConfigurationPostTransferMethod
	Implements IXmlSerialisable
	Implements ICloneable

	Public Style As FentenoConfigurationPostTransferMethodStyle
	Public Value As Integer
	Public Name As String
	Public IsAllowed As Boolean
	Public IsWorkbookOptionsAvailable As Boolean

	Public Sub Persist(ByVal Writer As XmlTextWriter) Implements IXmlSerialisable.Persist
		Writer.WriteElementString("Style", CInt(Style).ToString)
		Writer.WriteElementString("Value", Value.ToString)
		Writer.WriteElementString("Name", Name)
		Writer.WriteElementString("IsAllowed", IsAllowed.ToString)
		Writer.WriteElementString("IsWorkbookOptionsAvailable", IsWorkbookOptionsAvailable.ToString)
	End Sub

	Public Sub Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer) Implements IXmlSerialisable.Restore
		Style = CType(CInt(Reader.ReadElementString("Style")), FentenoConfigurationPostTransferMethodStyle)
		Value = CInt(Reader.ReadElementString("Value"))
		Name = Reader.ReadElementString("Name")
		IsAllowed = CBool(Reader.ReadElementString("IsAllowed"))

		' Backups at version 1 or lower carry no IsWorkbookOptionsAvailable element, so the field
		' keeps whatever value it already had.
		If BackupVersion > 1 Then
			If Style = FentenoConfigurationPostTransferMethodStyle.SytarelControlled And Value = FentenoConfigurationPostTransferMethodValue.RollOverNewBalance Then
				' Read the value and force it to be set as true.  Workbook options must always be selected
				Reader.ReadElementString("IsWorkbookOptionsAvailable")
				IsWorkbookOptionsAvailable = True
			Else
				IsWorkbookOptionsAvailable = CBool(Reader.ReadElementString("IsWorkbookOptionsAvailable"))
			End If
		End If
	End Sub

#Region " IClonable "
	Public Function Clone() As Object Implements ICloneable.Clone
		' All fields are value types or strings, so this shallow copy shares no mutable state.
		Return Me.MemberwiseClone
	End Function

	''' <summary>
	''' This overloads Equals rather than overriding it, so a call made through an Object reference
	''' still uses reference equality.
	''' </summary>
	Public Overloads Function Equals(ByVal o As FentenoConfigurationPostTransferMethod) As Boolean
		If Style <> o.Style Then Return False
		If Value <> o.Value Then Return False
		If Name <> o.Name Then Return False
		If IsAllowed <> o.IsAllowed Then Return False
		If IsWorkbookOptionsAvailable <> o.IsWorkbookOptionsAvailable Then Return False
		Return True
	End Function
#End Region

End Class

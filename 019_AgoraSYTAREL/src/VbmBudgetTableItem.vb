' Holds one row of budget table data and moves it to and from an XML backup. The row has key
' fields (workbook, account code, period, year, budget version, worksheet code name and line
' number), four more account codes, five amounts, sixteen analysis codes and last-update details.
' Persist writes one element per field in a fixed order. Restore must read them back in the order
' that matches the backup's version, because each read expects the next element by name. Equals
' compares every field, but compares the timestamp only to the second, which is the precision
' Persist keeps, so a restored item equals the item it was written from.
Imports System.Xml
Imports System.Globalization

''' <summary>
''' Callers set the fields directly and nothing here checks their values; the constructor only
''' supplies defaults.
''' </summary>
Public Class VbmBudgetTableItem
  Implements System.ICloneable, IBackupAndRestoreable

  Public WorkbookGuid As String
  Public AccountCode1 As String
  Public Period As String
  ''' <summary>
  ''' A version 1 backup has no Year element, so restoring one leaves Year at whatever it held
  ''' before, which is 0 for a newly constructed item.
  ''' </summary>
  Public Year As Integer
  Public BudgetVersion As Integer
  Public WorksheetCodeName As String
  Public LineNumber As Integer
  Public AccountCode2 As String
  Public AccountCode3 As String
  Public AccountCode4 As String
  Public AccountCode5 As String
  ''' <summary>
  ''' Amounts are compared exactly in Equals and written in the current culture's number format, so
  ''' 1234.5 appears as "1234,5" under a culture that uses comma decimals; Restore also parses with
  ''' the current culture, so a backup should be restored under the same culture settings.
  ''' </summary>
  Public Amount1 As Double
  Public Amount2 As Double
  Public Amount3 As Double
  Public Amount4 As Double
  Public Amount5 As Double
  Public AnalysisCode1 As String
  Public AnalysisCode2 As String
  Public AnalysisCode3 As String
  Public AnalysisCode4 As String
  Public AnalysisCode5 As String
  Public AnalysisCode6 As String
  Public AnalysisCode7 As String
  Public AnalysisCode8 As String
  Public AnalysisCode9 As String
  Public AnalysisCode10 As String
  Public AnalysisCode11 As String
  Public AnalysisCode12 As String
  Public AnalysisCode13 As String
  Public AnalysisCode14 As String
  Public AnalysisCode15 As String
  Public AnalysisCode16 As String
  Public WorkbookStatusGuid As String
  Public LastUpdatedUserName As String
  ''' <summary>
  ''' Survives a backup only to whole seconds, since Persist formats it as yyyyMMddHHmmss.
  ''' </summary>
  Public LastUpdatedDateTime As Date

  ''' <summary>
  ''' Every string starts as "" and the timestamp as SytarelMain.DateTimeDefault, so each field has
  ''' a defined value before Persist or Equals reads it.
  ''' </summary>
  Sub New()
    WorkbookGuid = ""
    AccountCode1 = ""
    Period = ""
    Year = 0
    BudgetVersion = 0
    WorksheetCodeName = ""
    LineNumber = 0
    AccountCode2 = ""
    AccountCode3 = ""
    AccountCode4 = ""
    AccountCode5 = ""
    Amount1 = 0
    Amount2 = 0
    Amount3 = 0
    Amount4 = 0
    Amount5 = 0
    AnalysisCode1 = ""
    AnalysisCode2 = ""
    AnalysisCode3 = ""
    AnalysisCode4 = ""
    AnalysisCode5 = ""
    AnalysisCode6 = ""
    AnalysisCode7 = ""
    AnalysisCode8 = ""
    AnalysisCode9 = ""
    AnalysisCode10 = ""
    AnalysisCode11 = ""
    AnalysisCode12 = ""
    AnalysisCode13 = ""
    AnalysisCode14 = ""
    AnalysisCode15 = ""
    AnalysisCode16 = ""
    WorkbookStatusGuid = ""
    LastUpdatedUserName = ""
    LastUpdatedDateTime = SytarelMain.DateTimeDefault
  End Sub

  ''' <summary>
  ''' A shallow MemberwiseClone is enough because every field is a value type or an immutable
  ''' string, so changing a field on the copy never affects the original.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim o As Object
    'Clone this instance
    o = Me.MemberwiseClone

    'Return the clone
    Return o
  End Function

  ''' <summary>
  ''' This is an Overloads, not an Overrides, so only callers holding a VbmBudgetTableItem reach it;
  ''' Object.Equals and GetHashCode keep reference behaviour. A Nothing argument throws
  ''' NullReferenceException at the first field access, and the first differing field returns False.
  ''' </summary>
  Public Overloads Function Equals(ByVal o As VbmBudgetTableItem) As Boolean
    ' ******************************************************************************************
    ' PURPOSE: Check if this item is an exact match to the one passed to us
    ' ******************************************************************************************
    'compare the properties of the items
    With Me
      ' VB string = follows the project's Option Compare setting and treats Nothing as equal to
      ' "", so an unset string matches an empty one.
      If Not .WorkbookGuid = o.WorkbookGuid Then Return False
      If Not .AccountCode1 = o.AccountCode1 Then Return False
      If Not .Period = o.Period Then Return False
      If Not .Year = o.Year Then Return False
      If Not .BudgetVersion = o.BudgetVersion Then Return False
      If Not .WorksheetCodeName = o.WorksheetCodeName Then Return False
      If Not .LineNumber = o.LineNumber Then Return False

      If Not .AccountCode2 = o.AccountCode2 Then Return False
      If Not .AccountCode3 = o.AccountCode3 Then Return False
      If Not .AccountCode4 = o.AccountCode4 Then Return False
      If Not .AccountCode5 = o.AccountCode5 Then Return False

      ' Doubles must match exactly, so 0.1 + 0.2 compared against 0.3 counts as different.
      If Not .Amount1 = o.Amount1 Then Return False
      If Not .Amount2 = o.Amount2 Then Return False
      If Not .Amount3 = o.Amount3 Then Return False
      If Not .Amount4 = o.Amount4 Then Return False
      If Not .Amount5 = o.Amount5 Then Return False

      If Not .AnalysisCode1 = o.AnalysisCode1 Then Return False
      If Not .AnalysisCode2 = o.AnalysisCode2 Then Return False
      If Not .AnalysisCode3 = o.AnalysisCode3 Then Return False
      If Not .AnalysisCode4 = o.AnalysisCode4 Then Return False
      If Not .AnalysisCode5 = o.AnalysisCode5 Then Return False
      If Not .AnalysisCode6 = o.AnalysisCode6 Then Return False
      If Not .AnalysisCode7 = o.AnalysisCode7 Then Return False
      If Not .AnalysisCode8 = o.AnalysisCode8 Then Return False
      If Not .AnalysisCode9 = o.AnalysisCode9 Then Return False
      If Not .AnalysisCode10 = o.AnalysisCode10 Then Return False
      If Not .AnalysisCode11 = o.AnalysisCode11 Then Return False
      If Not .AnalysisCode12 = o.AnalysisCode12 Then Return False
      If Not .AnalysisCode13 = o.AnalysisCode13 Then Return False
      If Not .AnalysisCode14 = o.AnalysisCode14 Then Return False
      If Not .AnalysisCode15 = o.AnalysisCode15 Then Return False
      If Not .AnalysisCode16 = o.AnalysisCode16 Then Return False

      If Not .WorkbookStatusGuid = o.WorkbookStatusGuid Then Return False
      If Not .LastUpdatedUserName = o.LastUpdatedUserName Then Return False
      ' Compares the formatted text, not the Date values, so fractional seconds and Kind are
      ' ignored: 10:15:30.2 and 10:15:30.9 on the same day are equal, which matches what a Persist
      ' and Restore round trip keeps.
      If Not .LastUpdatedDateTime.ToString("yyyyMMddHHmmss") = o.LastUpdatedDateTime.ToString("yyyyMMddHHmmss") Then Return False
    End With

    'if we get to this point, the items are identical
    Return True
  End Function

  ''' <summary>
  ''' Writes one child element per field inside whatever element the caller has opened. The
  ''' non-version-1 branch of Restore reads this same sequence, so adding, removing or reordering an
  ''' element needs a matching change there. WorkingFolder is not used and the result is always
  ''' True.
  ''' </summary>
  Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
    Writer.WriteElementString("WorkbookGuid", WorkbookGuid)
    Writer.WriteElementString("AccountCode1", AccountCode1)
    Writer.WriteElementString("Period", Period)
    Writer.WriteElementString("Year", Year.ToString())
    Writer.WriteElementString("BudgetVersion", BudgetVersion.ToString())
    Writer.WriteElementString("WorksheetCodeName", WorksheetCodeName)
    Writer.WriteElementString("LineNumber", LineNumber.ToString())

    Writer.WriteElementString("AccountCode2", AccountCode2)
    Writer.WriteElementString("AccountCode3", AccountCode3)
    Writer.WriteElementString("AccountCode4", AccountCode4)
    Writer.WriteElementString("AccountCode5", AccountCode5)

    Writer.WriteElementString("Amount1", Amount1.ToString())
    Writer.WriteElementString("Amount2", Amount2.ToString())
    Writer.WriteElementString("Amount3", Amount3.ToString())
    Writer.WriteElementString("Amount4", Amount4.ToString())
    Writer.WriteElementString("Amount5", Amount5.ToString())

    Writer.WriteElementString("AnalysisCode1", AnalysisCode1)
    Writer.WriteElementString("AnalysisCode2", AnalysisCode2)
    Writer.WriteElementString("AnalysisCode3", AnalysisCode3)
    Writer.WriteElementString("AnalysisCode4", AnalysisCode4)
    Writer.WriteElementString("AnalysisCode5", AnalysisCode5)
    Writer.WriteElementString("AnalysisCode6", AnalysisCode6)
    Writer.WriteElementString("AnalysisCode7", AnalysisCode7)
    Writer.WriteElementString("AnalysisCode8", AnalysisCode8)
    Writer.WriteElementString("AnalysisCode9", AnalysisCode9)
    Writer.WriteElementString("AnalysisCode10", AnalysisCode10)
    Writer.WriteElementString("AnalysisCode11", AnalysisCode11)
    Writer.WriteElementString("AnalysisCode12", AnalysisCode12)
    Writer.WriteElementString("AnalysisCode13", AnalysisCode13)
    Writer.WriteElementString("AnalysisCode14", AnalysisCode14)
    Writer.WriteElementString("AnalysisCode15", AnalysisCode15)
    Writer.WriteElementString("AnalysisCode16", AnalysisCode16)

    Writer.WriteElementString("WorkbookStatusGuid", WorkbookStatusGuid)
    Writer.WriteElementString("LastUpdatedUserName", LastUpdatedUserName)
    ' Fourteen digits with no separators; a time of 14:05:09.750 ends in 140509, and the
    ' milliseconds are dropped.
    Writer.WriteElementString("LastUpdatedDateTime", LastUpdatedDateTime.ToString("yyyyMMddHHmmss"))

    Return True
  End Function

  ''' <summary>
  ''' BackupVersion selects the element order: version 1 uses an older order without Year, and every
  ''' other value uses Persist's order. ReadElementString checks each element's name, so a mismatch
  ''' raises XmlException rather than filling the wrong field. The reader must start on the first
  ''' field element and finishes past the last one. WorkingFolder is not used, and the result is
  ''' True whenever nothing throws.
  ''' </summary>
  Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
    If BackupVersion = 1 Then
      'restore the properties of the item
      With Me
        ' The version 1 order starts with BudgetVersion and all five account codes, then reads
        ' Period, WorkbookGuid, WorksheetCodeName and LineNumber.
        .BudgetVersion = Reader.ReadElementString("BudgetVersion")

        .AccountCode1 = Reader.ReadElementString("AccountCode1")
        .AccountCode2 = Reader.ReadElementString("AccountCode2")
        .AccountCode3 = Reader.ReadElementString("AccountCode3")
        .AccountCode4 = Reader.ReadElementString("AccountCode4")
        .AccountCode5 = Reader.ReadElementString("AccountCode5")

        .Period = Reader.ReadElementString("Period")

        .WorkbookGuid = Reader.ReadElementString("WorkbookGuid")

        .WorksheetCodeName = Reader.ReadElementString("WorksheetCodeName")

        ' Assigning the element text to an Integer or Double field relies on VB's implicit
        ' conversion under the current culture; text that is not a number raises
        ' InvalidCastException.
        .LineNumber = Reader.ReadElementString("LineNumber")

        .Amount1 = Reader.ReadElementString("Amount1")
        .Amount2 = Reader.ReadElementString("Amount2")
        .Amount3 = Reader.ReadElementString("Amount3")
        .Amount4 = Reader.ReadElementString("Amount4")
        .Amount5 = Reader.ReadElementString("Amount5")

        .AnalysisCode1 = Reader.ReadElementString("AnalysisCode1")
        .AnalysisCode2 = Reader.ReadElementString("AnalysisCode2")
        .AnalysisCode3 = Reader.ReadElementString("AnalysisCode3")
        .AnalysisCode4 = Reader.ReadElementString("AnalysisCode4")
        .AnalysisCode5 = Reader.ReadElementString("AnalysisCode5")
        .AnalysisCode6 = Reader.ReadElementString("AnalysisCode6")
        .AnalysisCode7 = Reader.ReadElementString("AnalysisCode7")
        .AnalysisCode8 = Reader.ReadElementString("AnalysisCode8")
        .AnalysisCode9 = Reader.ReadElementString("AnalysisCode9")
        .AnalysisCode10 = Reader.ReadElementString("AnalysisCode10")
        .AnalysisCode11 = Reader.ReadElementString("AnalysisCode11")
        .AnalysisCode12 = Reader.ReadElementString("AnalysisCode12")
        .AnalysisCode13 = Reader.ReadElementString("AnalysisCode13")
        .AnalysisCode14 = Reader.ReadElementString("AnalysisCode14")
        .AnalysisCode15 = Reader.ReadElementString("AnalysisCode15")
        .AnalysisCode16 = Reader.ReadElementString("AnalysisCode16")

        .WorkbookStatusGuid = Reader.ReadElementString("WorkbookStatusGuid")
        .LastUpdatedUserName = Reader.ReadElementString("LastUpdatedUserName")
        ' ParseExact needs exactly the fourteen-digit yyyyMMddHHmmss layout; an empty or
        ' differently formatted value throws FormatException.
        .LastUpdatedDateTime = Date.ParseExact(Reader.ReadElementString("LastUpdatedDateTime"), "yyyyMMddHHmmss", CultureInfo.CurrentCulture)
      End With
    Else
      ' Any BackupVersion other than 1, including 0 or any later number, takes this branch, which
      ' mirrors Persist element for element.
      With Me
        .WorkbookGuid = Reader.ReadElementString("WorkbookGuid")
        .AccountCode1 = Reader.ReadElementString("AccountCode1")
        .Period = Reader.ReadElementString("Period")
        .Year = Reader.ReadElementString("Year")
        .BudgetVersion = Reader.ReadElementString("BudgetVersion")
        .WorksheetCodeName = Reader.ReadElementString("WorksheetCodeName")
        .LineNumber = Reader.ReadElementString("LineNumber")

        .AccountCode2 = Reader.ReadElementString("AccountCode2")
        .AccountCode3 = Reader.ReadElementString("AccountCode3")
        .AccountCode4 = Reader.ReadElementString("AccountCode4")
        .AccountCode5 = Reader.ReadElementString("AccountCode5")

        .Amount1 = Reader.ReadElementString("Amount1")
        .Amount2 = Reader.ReadElementString("Amount2")
        .Amount3 = Reader.ReadElementString("Amount3")
        .Amount4 = Reader.ReadElementString("Amount4")
        .Amount5 = Reader.ReadElementString("Amount5")

        .AnalysisCode1 = Reader.ReadElementString("AnalysisCode1")
        .AnalysisCode2 = Reader.ReadElementString("AnalysisCode2")
        .AnalysisCode3 = Reader.ReadElementString("AnalysisCode3")
        .AnalysisCode4 = Reader.ReadElementString("AnalysisCode4")
        .AnalysisCode5 = Reader.ReadElementString("AnalysisCode5")
        .AnalysisCode6 = Reader.ReadElementString("AnalysisCode6")
        .AnalysisCode7 = Reader.ReadElementString("AnalysisCode7")
        .AnalysisCode8 = Reader.ReadElementString("AnalysisCode8")
        .AnalysisCode9 = Reader.ReadElementString("AnalysisCode9")
        .AnalysisCode10 = Reader.ReadElementString("AnalysisCode10")
        .AnalysisCode11 = Reader.ReadElementString("AnalysisCode11")
        .AnalysisCode12 = Reader.ReadElementString("AnalysisCode12")
        .AnalysisCode13 = Reader.ReadElementString("AnalysisCode13")
        .AnalysisCode14 = Reader.ReadElementString("AnalysisCode14")
        .AnalysisCode15 = Reader.ReadElementString("AnalysisCode15")
        .AnalysisCode16 = Reader.ReadElementString("AnalysisCode16")

        .WorkbookStatusGuid = Reader.ReadElementString("WorkbookStatusGuid")
        .LastUpdatedUserName = Reader.ReadElementString("LastUpdatedUserName")
        .LastUpdatedDateTime = Date.ParseExact(Reader.ReadElementString("LastUpdatedDateTime"), "yyyyMMddHHmmss", CultureInfo.CurrentCulture)
      End With
    End If

    Return True
  End Function

  Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
    Get
      Return ""
    End Get
  End Property

End Class

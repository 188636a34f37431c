Imports System.Xml
Imports Agora.Engine

''' <summary>
''' Holds the definition for the workbook layout
''' </summary>
Public Class VbmBudgetWorksheet
    Implements ICloneable
    Implements IBackupAndRestoreable

    ''' <summary>
    ''' Every field starts as an empty string rather than Nothing, so new items compare and back up
    ''' as blanks.
    ''' </summary>
    Public CodeName As String = ""
    Public SheetName As String = ""
    Public WorkbookGuid As String = ""
    Public TransferFileName As String = ""

    Public Function Clone() As Object Implements System.ICloneable.Clone
        '**************************************************************************************************************************
        'Purpose:   Create a copy of this object
        'Parameters:None
        'Returns:   A cloned copy of this object
        '**************************************************************************************************************************
        Dim oReturn As Object

        ' All fields are strings, which cannot be changed in place, so a shallow copy is a full
        ' independent copy.
        oReturn = MemberwiseClone()

        Return oReturn

    End Function
    ''' <summary>
    ''' Equality is decided by code name, workbook guid and transfer file name only. Two items that
    ''' differ only in sheet name compare as equal.
    ''' </summary>
    Function Equals(ByVal o As VbmBudgetWorksheet) As Boolean
        '****************************************************************************************************************
        'Purpose:   See whether this item is the same as another instance of the same object
        'Accepts:   The other instance for the object
        'Returns:   True if the same, false if not
        '****************************************************************************************************************

        If Me.CodeName <> o.CodeName Then Return False
        If Me.WorkbookGuid <> o.WorkbookGuid Then Return False
        If Me.TransferFileName <> o.TransferFileName Then Return False

        Return True

    End Function
    ''' <summary>
    ''' Return the index by searching on sheet name
    ''' </summary>
    ''' <param name="Items">Items to process</param>
    ''' <param name="SheetName">The sheet name to search for</param>
    ''' <returns>The index of the first matching item, or -1 if not found</returns>
    Public Function FindIndexBySheetName(ByVal Items As List(Of VbmBudgetWorksheet), _
                                  ByVal SheetName As String) As Integer

        ' Returns the first match only, so later duplicates are never found. An empty list returns
        ' -1.
        For Index As Integer = 0 To Items.Count - 1
            If Items.Item(Index).SheetName = SheetName Then
                Return Index
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Return the object by searching on code name
    ''' </summary>
    ''' <param name="Items">Items to process</param>
    ''' <param name="CodeName">The sheet code name to search for</param>
    ''' <returns>Nothing if not found, otherwise the first instance of the code name</returns>
    Public Function FindItemByCodeName(ByVal Items As List(Of VbmBudgetWorksheet), _
                                       ByVal CodeName As String) As VbmBudgetWorksheet

        ' Returns the first match only. An empty list returns Nothing.
        For Index As Integer = 0 To Items.Count - 1
            If Items.Item(Index).CodeName = CodeName Then
                Return Items.Item(Index)
            End If
        Next

        Return Nothing
    End Function


#Region "Backup and Restore Implementation"

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        ' The elements must be written in the same order that Restore reads them.
        Writer.WriteElementString("CodeName", CodeName)
        Writer.WriteElementString("SheetName", SheetName)
        Writer.WriteElementString("WorkbookGuid", WorkbookGuid)
        Writer.WriteElementString("TransferFileName", TransferFileName)

        Return True
    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        ' ReadElementString reads in sequence and throws if the next element has a different name.
        ' Keep this order in step with Persist.
        CodeName = Reader.ReadElementString("CodeName")
        SheetName = Reader.ReadElementString("SheetName")
        WorkbookGuid = Reader.ReadElementString("WorkbookGuid")
        TransferFileName = Reader.ReadElementString("TransferFileName")

        Return True
    End Function

#End Region

End Class

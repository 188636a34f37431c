' Lets the user pick one transfer file and stores its bytes in the lasAG_GvbmSetupFile table under
' the file's name. Execute checks the display, shows an open-file dialog and reads the chosen file
' into a byte array. It passes that array to DatabaseInsert with the name stripped of its
' directory. DatabaseInsert works in two stages. It first inserts a row that holds only the name
' and a second value. It then reopens that row by name through a recordset and writes the bytes
' into its File field. This second stage runs inside a transaction only on MSSQL connections.
Option Strict On

Imports Agora.Console
Imports Agora.Engine
Imports Agora.Needle
Imports System.IO

Public Class CommandImportTransferFile
    Inherits Command


    Private Const _Text As String = "Import Transfer File"
    Private Const _AccessKey As Char = "T"c

    ''' <summary>
    ''' The insert and the failure warning use this constant, but the SELECT in DatabaseInsert names
    ''' the table literally, so both must change together.
    ''' </summary>
    Private Const TableName As String = "lasAG_GvbmSetupFile"

    Private _ConnectionIndex As Integer


    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(_Text)

        IconHashTable = SytarelMain.IconHashTable : IconName = "Block Green"
        CommandGroupName = "Debug"
        CommandGroupDisplayOrder = 99999
        CommandDisplayOrder = 100

        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub


    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        Using oDialog As New OpenFileDialog
            With oDialog
                .Filter = oAgora.Translate("@FILE_FILTER1", New String() {"@TRANSFER_FILE", "lsd"})
                .Multiselect = False
                .RestoreDirectory = True
                If .ShowDialog = DialogResult.OK Then
                    Dim bFile() As Byte = oNeedle.FileToByteArray(.FileName)
                    If DatabaseInsert(Path.GetFileName(.FileName), bFile) Then
                        SafeMessage("Inserted!", , , MessageBoxIcon.Information)
                    End If
                End If
            End With
        End Using

        ' Returns True when the dialog is cancelled and when the insert fails; only the
        ' "Inserted!" message differs.
        Return True

    End Function

    Private Function DatabaseInsert(ByVal FileName As String, ByVal File() As Byte) As Boolean
        'Save file detils to repository file

        Dim oInsert As New SqlHandlerInsert(TableName)

        ' The row is created without the file content, so the bytes arrive later as an update to
        ' the row found by name.
        oInsert.AddValue(FileName)
        oInsert.AddValue("0", True)

        ' A failed insert returns before any transaction has begun, so there is nothing to roll
        ' back.
        If Not oInsert.Execute(Connection.Object, Connection.FentenoProductCode) Then
            Return False
        End If

        Dim oRecordSet As ADODB.Recordset = Nothing
        ' On other engines no begin, commit or rollback is issued, and the update stands alone.
        If oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine() = csEngineConstants.LS_CONNECTION.IS_MSSQL Then
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        End If

        ' Quotes are doubled so a name keeps to one SQL literal; for example, a'b.lsd becomes
        ' 'a''b.lsd'.
        Dim sSQL As String = "SELECT * FROM lasAG_GvbmSetupFile WHERE Name='" & FileName.Replace("'", "''") & "'"

        Try
            oAgora.Fenteno.ProductFind(Connection.FentenoProductCode)
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, oRecordSet, sSQL)
            oRecordSet.Fields("File").Value = oAgora.Fenteno.ValueForRecordSet(File)
            oRecordSet.Update()

            oRecordSet.Close() : oRecordSet = Nothing

            If oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine() = csEngineConstants.LS_CONNECTION.IS_MSSQL Then
                oAgora.Fenteno.ConnectionCommit(Connection.Object)
            End If

            oAgora.Fenteno.RecordSetWrapup(oRecordSet)

        Catch e As Exception
            ' On failure the recordset is wrapped up, the transaction begun above is rolled back and
            ' a warning is logged.
            oAgora.Fenteno.RecordSetWrapup(oRecordSet)
            If oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine() = csEngineConstants.LS_CONNECTION.IS_MSSQL Then
                oAgora.Fenteno.ConnectionRollback(Connection.Object)
            End If
            oAgora.Debug.Warning("Unable to update record", TableName, e.Message)
            Return False
        End Try

        Return True
    End Function

End Class

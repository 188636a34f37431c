''' <summary>
''' Pairs budget-file records of the stored-file type with the stored-file records they point to, so
''' callers can read and write both as one item. Each read gets BudgetFile rows from the BudgetFile
''' table handler, then looks up each row's StoredFile by its FileGuid, one lookup per row. Add,
''' Delete and Update call private routines that open a transaction on the shared connection, change
''' both tables in a set order, write a synchronisation record, and commit. Any False result or
''' exception rolls the transaction back.
''' </summary>
Public Class DatabaseHandlerBudgetFileHelperStoredFile
    Inherits DatabaseHandlerBase
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "")
    End Sub
''' <summary>
''' Gets the group's BudgetFile rows of the StoredFile type and wraps each with its StoredFile,
''' keeping the order of the returned list. Whatever StoredFile.FindByGuid gives back is stored
''' unchecked, so callers should not assume StoredFile is set.
''' </summary>
Public Function FindListSecureByParentGuidForDisplay(ByVal BudgetGroupGuid As String) As List(Of VbmBudgetFileItemHelperStoredFile)
        Dim a_list_Single As List(Of VbmBudgetFileItem) '_list_Single
        Dim a_list_Double As New List(Of VbmBudgetFileItemHelperStoredFile) '_list_Double
        Dim a_Index As Integer
        Dim Item_Single As VbmBudgetFileItem
        Dim Item_Double As VbmBudgetFileItemHelperStoredFile
        'If File for this type is already in place we grab all of the files in there
        a_list_Single = Connection.Database.TableHandlers.BudgetFile.FindListSecureByParentGuidForDisplay(BudgetGroupGuid, VbmBudgetFileType.StoredFile)
        'If there are file reference records available for this type, we return the array
        For a_Index = 0 To a_list_Single.Count - 1
            Item_Single = a_list_Single(a_Index)
            Item_Double = New VbmBudgetFileItemHelperStoredFile
            Item_Double.File = Item_Single
            ' One database lookup per row, so cost grows with the number of files in the group.
            Item_Double.StoredFile = Connection.Database.TableHandlers.StoredFile.FindByGuid(Item_Single.FileGuid)
            a_list_Double.Add(Item_Double)
        Next
        Return a_list_Double
    End Function
    ''' <summary>
    ''' Same pairing as the group-based read, but over every StoredFile-type BudgetFile row,
    ''' whatever its parent. GetLookupData builds its rows from this list.
    ''' </summary>
    Public Function FindListForManager() As List(Of VbmBudgetFileItemHelperStoredFile)
        Dim a_list_Single As List(Of VbmBudgetFileItem) '_list_Single
        Dim a_list_Double As New List(Of VbmBudgetFileItemHelperStoredFile) '_list_Double
        Dim a_Index As Integer
        Dim Item_Single As VbmBudgetFileItem
        Dim Item_Double As VbmBudgetFileItemHelperStoredFile
        'If File for this type is already in place we grab all of the files in there
        a_list_Single = Connection.Database.TableHandlers.BudgetFile.FindListByFileType(VbmBudgetFileType.StoredFile)
        'If there are file reference records available for this type, we return the array
        For a_Index = 0 To a_list_Single.Count - 1
            Item_Single = a_list_Single(a_Index)
            Item_Double = New VbmBudgetFileItemHelperStoredFile
            Item_Double.File = Item_Single
            Item_Double.StoredFile = Connection.Database.TableHandlers.StoredFile.FindByGuid(Item_Single.FileGuid)
            a_list_Double.Add(Item_Double)
        Next
        Return a_list_Double
    End Function
    ''' <summary>
    ''' Returns Nothing when no BudgetFile row has this Guid; the row's file type is not checked
    ''' here.
    ''' </summary>
    Public Function FindByGuid(ByVal Guid As String) As VbmBudgetFileItemHelperStoredFile
        Dim a_File As VbmBudgetFileItem
        a_File = Connection.Database.TableHandlers.BudgetFile.FindByGuid(Guid)
        If a_File Is Nothing Then Return Nothing
        Dim a_Double As New VbmBudgetFileItemHelperStoredFile
        a_Double.File = a_File
        a_Double.StoredFile = Connection.Database.TableHandlers.StoredFile.FindByGuid(a_File.FileGuid)
        Return a_Double
    End Function
    Public Function Add(ByVal Item As VbmBudgetFileItemHelperStoredFile) As Boolean
        Add = DatabaseInsert(Item)
    End Function
    ''' <summary>
    ''' The StoredFile must be added first, because its Guid is only known after that and is copied
    ''' into the BudgetFile row before that row is written.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As VbmBudgetFileItemHelperStoredFile) As Boolean
        '----------------------------------------------------------------------------------
        'Tables affected
        '   StoredFile
        '   BudgetFile
        '   Main
        '
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
        Try
            ' Each failed step jumps to the rollback label, so a half-written pair is never
            ' committed.
            If Not Connection.Database.TableHandlers.StoredFile.Add(Item.StoredFile) Then GoTo DatabaseInsertExit
            ' This link is what every Find method later uses to join the two records.
            Item.File.FileGuid = Item.StoredFile.Guid
            If Not Connection.Database.TableHandlers.BudgetFile.Add(Item.File) Then GoTo DatabaseInsertExit
            If Not Connection.WriteSynchronisationRecord() Then GoTo DatabaseInsertExit
            SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
            Return True
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try
' Reached on a GoTo from a failed step or by falling out of the Catch; the success path has
' already returned.
DatabaseInsertExit:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function
    Public Function Delete(ByVal Item As VbmBudgetFileItemHelperStoredFile, Optional ByVal IsAudit As Boolean = True) As Boolean
        Delete = DatabaseDelete(Item, IsAudit)
    End Function
    Private Function DatabaseDelete(ByVal Item As VbmBudgetFileItemHelperStoredFile, Optional ByVal IsAudit As Boolean = True) As Boolean
        '----------------------------------------------------------------------------------
        'Tables affected
        '   StoredFile
        '   BudgetFile
        '   Main
        '
        'Tables not affected
        '   Cash Item
        '
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
        Try
            ' The BudgetFile row that refers to the stored file is removed before the StoredFile
            ' itself. Both happen inside one transaction, so a failure in either undoes both.
            If Not Connection.Database.TableHandlers.BudgetFile.Delete(Item.File) Then GoTo DatabaseDeleteExit
            If Not Connection.Database.TableHandlers.StoredFile.Delete(Item.StoredFile) Then GoTo DatabaseDeleteExit
            If Not Connection.WriteSynchronisationRecord() Then GoTo DatabaseDeleteExit
            SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
            Return True
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try
DatabaseDeleteExit:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function
    Public Function Update(ByVal Item As VbmBudgetFileItemHelperStoredFile, Optional ByVal IsBatchMode As Boolean = False) As Boolean
        Update = DatabaseUpdate(Item, IsBatchMode)
    End Function

    ''' <summary>
    ''' IsBatchMode is passed to both table updates and also decides whether a synchronisation
    ''' record is written here.
    ''' </summary>
    Private Function DatabaseUpdate(ByVal Item As VbmBudgetFileItemHelperStoredFile, Optional ByVal IsBatchMode As Boolean = False) As Boolean
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
        Try
            Dim a_ScreenValue As VbmBudgetFileItemHelperStoredFile = FindByGuid(Item.File.Guid)

            If Not Connection.Database.TableHandlers.BudgetFile.Update(Item.File, IsBatchMode, True) Then GoTo DatabaseUpdateExit
            If Not Connection.Database.TableHandlers.StoredFile.Update(Item.StoredFile, IsBatchMode) Then GoTo DatabaseUpdateExit
            ' In batch mode no synchronisation record is written, but the transaction is still
            ' committed.
            If Not IsBatchMode Then
                If Not Connection.WriteSynchronisationRecord() Then GoTo DatabaseUpdateExit
            End If
            SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
            Return True
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try
DatabaseUpdateExit:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False
    End Function
    ''' <summary>
    ''' Builds a backslash path by walking up BudgetGroup parents until a group whose parent is a
    ''' Budget, then puts the budget name in front. For example, group Q1 under group Travel, whose
    ''' parent is budget Ops, gives "Q1", then "Travel\Q1", then "Ops\Travel\Q1". A missing group or
    ''' budget puts "???" in place of the rest of the path.
    ''' </summary>
    Private Function PathToBudget(ByVal Guid As String) As String
        Dim a_Item As VbmBudgetGroupItem
        Dim a_Parent As VbmBudgetItem
        Dim a_SafeIndex As Integer
        Dim a_Path As String
        a_Item = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Guid)
        If a_Item Is Nothing Then Return "???"
        a_Path = a_Item.Name
        While a_Item.ParentType <> VbmBudgetGroupParentType.Budget
            a_Item = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(a_Item.ParentGuid)
            If a_Item Is Nothing Then
                Return "???\" & a_Path
            End If
            a_Path = a_Item.Name & "\" & a_Path
            a_SafeIndex = a_SafeIndex + 1
            ' Stops after 1000 steps up the tree and returns an empty string, so a cycle in the
            ' parent links cannot loop forever.
            If a_SafeIndex > 1000 Then Return ""
        End While
        If a_Item Is Nothing Then Return "???\" & a_Path
        If a_Item.ParentType = VbmBudgetGroupParentType.Budget Then
            a_Parent = Connection.Database.TableHandlers.Budget.FindByGuid(a_Item.ParentGuid)
            If a_Parent Is Nothing Then Return "???\" & a_Path
            Return a_Parent.Name & "\" & a_Path
        End If
        Return "???\" & a_Path
    End Function

    ''' <summary>
    ''' Linear search on the BudgetFile Guid. It returns the first match, or -1 when the list is
    ''' empty or has no match.
    ''' </summary>
    Public Function FindIndexByGuid(ByVal Item As List(Of VbmBudgetFileItemHelperStoredFile), ByVal Guid As String) As Integer
        Dim a_Index As Integer

        For a_Index = 0 To Item.Count - 1
            If Item(a_Index).File.Guid = Guid Then
                Return a_Index
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Matches on FileGuid, the Guid of the linked StoredFile, not on the BudgetFile's own Guid. It
    ''' returns the first match or Nothing.
    ''' </summary>
    Public Function FindByFileGuid(ByVal Item As List(Of VbmBudgetFileItemHelperStoredFile), ByVal FileGuid As String) As VbmBudgetFileItemHelperStoredFile
        Dim a_Index As Integer
        For a_Index = 0 To Item.Count - 1
            If Item(a_Index).File.FileGuid = FileGuid Then
                Return Item(a_Index)
            End If
        Next
        Return Nothing
    End Function
''' <summary>
''' Looks the row up in the database by its StoredFile Guid instead of in a list in memory. It
''' returns Nothing when no BudgetFile row refers to that file.
''' </summary>
Public Function FindByFileGuid(ByVal FileGuid As String) As VbmBudgetFileItemHelperStoredFile
        Dim a_FileItem As VbmBudgetFileItem
        a_FileItem = Connection.Database.TableHandlers.BudgetFile.FindByFileGuid(FileGuid)
        If a_FileItem Is Nothing Then Return Nothing
        Dim a_Result As New VbmBudgetFileItemHelperStoredFile
        a_Result.File = a_FileItem
        a_Result.StoredFile = Connection.Database.TableHandlers.StoredFile.FindByGuid(a_FileItem.FileGuid)
        Return a_Result
    End Function
    ''' <summary>
    ''' Index form of the in-memory FileGuid search, returning -1 when nothing matches.
    ''' </summary>
    Public Function FindIndexByFileGuid(ByVal Item As List(Of VbmBudgetFileItemHelperStoredFile), ByVal FileGuid As String) As Integer
        Dim a_Index As Integer

        For a_Index = 0 To Item.Count - 1
            If Item(a_Index).File.FileGuid = FileGuid Then
                Return a_Index
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' The result list is only created when the first row is found. An empty or Nothing result from
    ''' the handler therefore gives Nothing, not an empty list, so callers must test for Nothing.
    ''' </summary>
    Public Function FindArrayStoredFile(ByVal ProfileGuid As String) As List(Of VbmBudgetFileItemHelperStoredFile)
        Dim a_Result As VbmBudgetFileItemHelperStoredFile
        Dim a_Array As List(Of VbmBudgetFileItemHelperStoredFile) = Nothing
        Dim a_SingleFileList As New List(Of VbmBudgetFileItem)
        Dim a_SingleFileIndex As Integer
        a_SingleFileList = Connection.Database.TableHandlers.BudgetFile.FindArrayListForProfileDataIntegrity(ProfileGuid, VbmBudgetFileType.StoredFile)
        If a_SingleFileList Is Nothing Then Return Nothing
        'If the File for this type exist, we return all the linked files information
        For a_SingleFileIndex = 0 To a_SingleFileList.Count - 1
            If a_Array Is Nothing Then
                a_Array = New List(Of VbmBudgetFileItemHelperStoredFile)
            End If
            a_Result = New VbmBudgetFileItemHelperStoredFile
            a_Result.File = a_SingleFileList(a_SingleFileIndex)
            a_Result.StoredFile = Me.Connection.Database.TableHandlers.StoredFile.FindByGuid(a_Result.File.FileGuid)
            a_Array.Add(a_Result)
        Next
        Return a_Array
    End Function
    ''' <summary>
    ''' Returns only the BudgetFile Guids and does no StoredFile lookups, which makes it cheaper
    ''' than the paired reads.
    ''' </summary>
    Public Function FindGuidArrayByParentGuid(ByVal ParentGuid As String) As List(Of String)
        Dim a_Array As List(Of VbmBudgetFileItem)
        Dim a_Result As New List(Of String)
        Dim a_Index As Integer
        a_Array = Connection.Database.TableHandlers.BudgetFile.FindListByParentAndFileType(ParentGuid, VbmBudgetFileType.StoredFile)
        For a_Index = 0 To a_Array.Count - 1
            a_Result.Add(a_Array(a_Index).Guid)
        Next
        Return a_Result
    End Function
    ''' <summary>
    ''' Collects the StoredFile-type rows of every group given, one group after another, into a
    ''' single list. Groups whose lookup gives Nothing are skipped. The result is Nothing for null
    ''' or empty input, or when no group yields a row.
    ''' </summary>
    Public Function FindArrayStoredFile(ByVal DataIntegrityBudgetGroup As List(Of VbmBudgetGroupItem)) As List(Of VbmBudgetFileItemHelperStoredFile)
        If DataIntegrityBudgetGroup Is Nothing Then Return Nothing
        If DataIntegrityBudgetGroup.Count = 0 Then Return Nothing
        Dim a_Result As VbmBudgetFileItemHelperStoredFile
        Dim a_Array As List(Of VbmBudgetFileItemHelperStoredFile) = Nothing
        Dim a_List As New List(Of VbmBudgetFileItem)
        Dim a_BudgetGroup As VbmBudgetGroupItem
        Dim a_BudgetGroupIndex As Integer
        Dim a_ArrayIndex As Integer
        For a_BudgetGroupIndex = 0 To DataIntegrityBudgetGroup.Count - 1
            a_BudgetGroup = DataIntegrityBudgetGroup.Item(a_BudgetGroupIndex)
            'If File for this type is already in place we grab all of the files in there
            a_List = Connection.Database.TableHandlers.BudgetFile.FindArrayListForBudgetGroupDataIntegrity(a_BudgetGroup.Guid, VbmBudgetFileType.StoredFile)
            'If result is nothing we move to the next budget group item
            If a_List Is Nothing Then Continue For
            'If the File for this type exist, we return all the linked files information
            For a_ArrayIndex = 0 To a_List.Count - 1
                If a_Array Is Nothing Then
                    a_Array = New List(Of VbmBudgetFileItemHelperStoredFile)
                End If
                a_Result = New VbmBudgetFileItemHelperStoredFile
                a_Result.File = a_List(a_ArrayIndex)
                a_Result.StoredFile = Me.Connection.Database.TableHandlers.StoredFile.FindByGuid(a_Result.File.FileGuid)
                a_Array.Add(a_Result)
            Next
        Next
        Return a_Array
    End Function

    ''' <summary>
    ''' The rows of the lookup dialog: one a file, in the manager's order.
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic)
        Dim List As List(Of VbmBudgetFileItemHelperStoredFile) = FindListForManager()
        ' Both lists come from ConvertAll over the same list, so each name and Guid share an
        ' index. The display name is the BudgetFile name, not the stored file's.
        LookupDataFill(Detail, List.ConvertAll(Function(i) i.File.Name), List.ConvertAll(Function(i) i.File.Guid), Nothing)
    End Sub

End Class

' Physically compacts database tables after profile, contact, budget or budget-group records are
' deleted, by sending a PACK statement per table through oAgora.Fenteno. Each public sub follows
' the same pattern: check that the product's connection engine equals LS_CONNECTION.IS_ACCESS,
' call ConnectionFix on the connection object, then pack a fixed list of tables one at a time. A
' failed statement only logs a warning, and the sub moves on to the next table. Any exception ends
' the sub early and is logged as a warning, so callers never see a failure.
Imports Agora.Needle
Imports Agora.Gateway
Imports Agora.Engine

Module FoxProException

    ''' <summary>
    ''' Packs seven tables in order: Profile, ProfileExtend, then Budget, BudgetGroup, BudgetFile,
    ''' BudgetWorkbook and BudgetUser.
    ''' </summary>
    Public Sub PackAfterProfileDelete(ByVal Connection As TreeItemConnection)
        Try
            ' For any other engine the whole body is skipped, so the call does nothing and logs
            ' nothing.
            If oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine = csEngineConstants.LS_CONNECTION.IS_ACCESS Then
                ' Runs once on the connection object before any PACK statement is sent. If it
                ' throws, the Catch below handles it and no table is packed.
                oAgora.Fenteno.ConnectionFix(Connection.Object)
                ' The statement is "PACK " followed directly by the handler's
                ' BackupAndRestoreName. For a name such as Profile, the text sent is "PACK
                ' Profile".
                Dim sSql = "PACK " & Connection.Database.TableHandlers.Profile.BackupAndRestoreName
                ' A False result is not fatal. The warning carries the exact statement text, and
                ' packing continues with the next table, so one bad table does not block the
                ' others.
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.ProfileExtend.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.Budget.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetGroup.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetFile.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetWorkbook.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetUser.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
            End If
        Catch ex As Exception
            ' Only the message is logged; the stack and the remaining tables are dropped. An
            ' exception while reading a handler's name stops all later tables in the list as well.
            oAgora.Debug.Warning(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Packs four tables: Contact, Budget, BudgetGroup and BudgetFile. It uses the same engine
    ''' check, ConnectionFix call and warn-and-continue handling as the profile version.
    ''' </summary>
    Public Sub PackAfterContactDelete(ByVal Connection As TreeItemConnection)
        Try
            If oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine = csEngineConstants.LS_CONNECTION.IS_ACCESS Then
                oAgora.Fenteno.ConnectionFix(Connection.Object)
                ' Contact is packed first, and the budget-related tables follow in the same
                ' relative order used by the other subs.
                Dim sSql = "PACK " & Connection.Database.TableHandlers.Contact.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.Budget.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetGroup.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetFile.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
            End If
        Catch ex As Exception
            ' As in the other subs, a thrown exception is reduced to a warning and the method
            ' returns normally.
            oAgora.Debug.Warning(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Packs five tables, starting at Budget and continuing through BudgetGroup, BudgetFile,
    ''' BudgetWorkbook and BudgetUser. This is the profile list without its first two entries.
    ''' </summary>
    Public Sub PackAfterBudgetDelete(ByVal Connection As TreeItemConnection)
        Try
            If oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine = csEngineConstants.LS_CONNECTION.IS_ACCESS Then
                oAgora.Fenteno.ConnectionFix(Connection.Object)
                ' Each statement reuses the single sSql variable. It is overwritten before every
                ' execute, so the warning always shows the statement that just failed.
                Dim sSql = "PACK " & Connection.Database.TableHandlers.Budget.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetGroup.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetFile.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetWorkbook.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetUser.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
            End If
        Catch ex As Exception
            ' Errors are swallowed here too. Callers cannot tell whether any table was actually
            ' packed.
            oAgora.Debug.Warning(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Packs four tables: BudgetGroup, BudgetFile, BudgetWorkbook and BudgetUser. This is the
    ''' budget list without Budget itself.
    ''' </summary>
    Public Sub PackAfterBudgetGroupDelete(ByVal Connection As TreeItemConnection)
        Try
            If oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine = csEngineConstants.LS_CONNECTION.IS_ACCESS Then
                oAgora.Fenteno.ConnectionFix(Connection.Object)
                ' BudgetGroup is packed first, before the tables that follow it in every list
                ' above.
                Dim sSql = "PACK " & Connection.Database.TableHandlers.BudgetGroup.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetFile.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetWorkbook.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If
                sSql = "PACK " & Connection.Database.TableHandlers.BudgetUser.BackupAndRestoreName
                If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSql, False) Then
                    oAgora.Debug.Warning("Failed to pack table", sSql)
                End If

            End If
        Catch ex As Exception
            ' An exception here, for example from ConnectionFix, is logged by message only and
            ' leaves any later tables unpacked.
            oAgora.Debug.Warning(ex.Message)
        End Try
    End Sub

End Module

' Loads a connection's module definitions from a binary module file and copies them into that
' connection's serial module list. The file is read field by field in a fixed order into local
' header and module structures. A second pass then translates each description and parses the
' attribute text into an application mapping and user-allocation flags. If the file is missing,
' unreadable or has no modules, a single blank module is created so that later code always finds
' at least one entry.
Partial Friend Class csEngineBase
    Inherits Agora.Engine.csEngineBaseGlobals

    ''' <summary>
    ''' ConIndex selects the entry in curcon that supplies the directory and product code and
    ''' receives the module list; the method never changes it.
    ''' </summary>
    Public Sub ConnectSettingsLoadModuleDetails(ByRef ConIndex As Short)

        'load the ini items
        Dim Header As LS_ALCHEMY_GENERAL_HEADER_FILE_STRUCT = Nothing
        Dim Mods As LS_ALCHEMY_MODULE_FILE_STRUCT = Nothing

        Dim i As Integer
        Dim NumSubs As Integer
        Dim ArrayBase As Integer
        Dim TStr As String = ""
        Dim c As String = ""

        Dim h As Short
        Try
            With curcon.Item(ConIndex)
                'get the module file
                TStr = .Directory & "LsAlchemy-" & .ProductCode & ".TBM"

                LogMessage("ConnectSettingsLoadModuleDetails", TStr)
                'now get the header
                Try
                    ' Each read advances the file position, so these reads must match the file's
                    ' field order exactly; reordering or skipping one would misread every field
                    ' after it.
                    h = FreeFile()
                    FileOpen(h, TStr, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                    Header.HeaderTag = StructGetStringFromBinaryOpenedFile(h)
                    Header.FileType = StructGetStringFromBinaryOpenedFile(h)
                    Header.ProductCode = StructGetStringFromBinaryOpenedFile(h)
                    Header.ProductDescription = StructGetStringFromBinaryOpenedFile(h)
                    FileGet(h, Header.DateStamp)
                    Header.Buffer = StructGetStringFromBinaryOpenedFile(h)
                    FileGet(h, Header.RecordCount)
                    FileGetObject(h, Header.Reserve1)
                    FileGetObject(h, Header.Reserve2)
                    ' An empty tag, such as from an empty file, is skipped without a warning; in
                    ' both cases Mods.Count stays 0 and the single-module fallback below is used.
                    If Header.HeaderTag <> "RENVEREX ALCHEMY SCRIPT DEF" Then
                        If Header.HeaderTag <> "" Then
                            SystemWarning(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, "Invalid module definition file format " & TStr)
                        End If
                    Else
                        'now get the array
                        FileGet(h, Mods.Count)
                        ' This sizes the array to indices 0 through Count+1, which leaves room for
                        ' the loop below whether the stored array starts at 0 or 1.
                        ReDim Mods.Item(Mods.Count + 1)
                        ' The array header gives the stored bounds; an ArrayBase of -1 means no
                        ' elements were written, so the loop is skipped.
                        Call StructGetSingleDimensionArrayHeader(h, ArrayBase, NumSubs)
                        If ArrayBase <> -1 Then
                            For i = ArrayBase To NumSubs
                                FileGet(h, Mods.Item(i).Id)
                                Mods.Item(i).Description = StructGetStringFromBinaryOpenedFile(h)
                                Mods.Item(i).ControlTag = StructGetStringFromBinaryOpenedFile(h)
                                Mods.Item(i).ProductIDScript = StructGetStringFromBinaryOpenedFile(h)
                                Mods.Item(i).Password = StructGetStringFromBinaryOpenedFile(h)
                                Mods.Item(i).Attributes = StructGetStringFromBinaryOpenedFile(h)
                                Mods.Item(i).Comments = StructGetStringFromBinaryOpenedFile(h)
                                FileGetObject(h, Mods.Item(i).Reserved1)
                                FileGetObject(h, Mods.Item(i).Reserved2)
                                FileGet(h, Mods.Item(i).Reserved3)
                            Next i
                        End If
                        ' The trailing reserved fields are never used after this point, but they
                        ' are still part of the record layout being read.
                        FileGetObject(h, Mods.Reserved1)
                        FileGetObject(h, Mods.Reserved2)
                        FileGetObject(h, Mods.Reserved3)
                        FileGetObject(h, Mods.Reserved4)
                        FileGetObject(h, Mods.Reserved5)
                        FileGetObject(h, Mods.Reserved6)
                        FileGet(h, Mods.Reserved7)
                        FileGet(h, Mods.Reserved8)
                        Mods.Reserved9 = StructGetStringFromBinaryOpenedFile(h)
                    End If

                    FileClose(h)
                Catch ex As Exception
                    ' Any failure is logged here, whether the file is missing or a read goes wrong
                    ' partway, and Mods may be partly filled. The close is wrapped on its own
                    ' because the handle may never have been opened.
                    LogMessage("", "No Modules file found " & ex.Message)
                    Try
                        FileClose(h)
                    Catch
                    End Try
                End Try

            End With

            With curcon.Item(ConIndex)
                'now check if we got any modules
                If Mods.Count = 0 Then
                    'no modules - allocate a minimum of 1
                    LogMessage("", "No Modules Defined")
                    ' The fallback module takes index 1 and the array covers 0..1; index 0 is left
                    ' unused, matching the 1-based loop below.
                    .Serial.Modules.Count = 1
                    ReDim .Serial.Modules.Item(.Serial.Modules.Count)
                    .Serial.Modules.Item(.Serial.Modules.Count).ModuleId = 1
                    .Serial.Modules.Item(.Serial.Modules.Count).Description = ""
                    .Serial.Modules.Item(.Serial.Modules.Count).ControlTag = ""
                    .Serial.Modules.Item(.Serial.Modules.Count).ProductIDScript = ""
                    .Serial.Modules.Item(.Serial.Modules.Count).Password = ""
                    If curcon.Item(ConIndex).ProductFlags(LS_ALCHEMY_PRODUCT_FLAG_CONSTANT.lprfProductHasUsers) Then
                        .Serial.Modules.Item(.Serial.Modules.Count).UserConcurrentMode = True
                    End If
                Else
                    .Serial.Modules.Count = Mods.Count
                    'setup the grid
                    ReDim .Serial.Modules.Item(.Serial.Modules.Count)
                    ' Only entries 1..Count are copied, so an entry stored at index 0 would be
                    ' ignored.
                    For i = 1 To Mods.Count
                        .Serial.Modules.Item(i).ModuleId = Mods.Item(i).Id
                        .Serial.Modules.Item(i).Description = TranslateMes(Mods.Item(i).Description)
                        .Serial.Modules.Item(i).ControlTag = Mods.Item(i).ControlTag
                        .Serial.Modules.Item(i).ProductIDScript = Mods.Item(i).ProductIDScript
                        .Serial.Modules.Item(i).Password = Mods.Item(i).Password
                        .Serial.Modules.Item(i).Attributes = Trim(Mods.Item(i).Attributes)
                        'check if it maps to an application
                        Dim st As Integer
                        ' The search is done on an upper-cased copy, but Mid works on the original
                        ' text at the same positions. For example, "{App=5}{UserPooled}" gives
                        ' st=1, then c="5}{UserPooled}", then the brace is found at 2, so c="5"
                        ' and MapsToApplication=5.
                        st = InStr(UCase(.Serial.Modules.Item(i).Attributes), "{APP=")
                        If st <> 0 Then
                            c = Mid(.Serial.Modules.Item(i).Attributes, st + Len("{APP="))
                            ' If there is no closing brace, the whole rest of the attribute text
                            ' is passed to ValCurrency.
                            st = InStr(c, "}")
                            If st <> 0 Then
                                c = Left(c, st - 1)
                            End If
                            .Serial.Modules.Item(i).MapsToApplication = CInt(ValCurrency((c)))

                        Else
                            .Serial.Modules.Item(i).MapsToApplication = LS_APPLICATION.IS_NONE
                        End If
                        'module allocations
                        'check user allocations
                        If InStr(UCase(.Serial.Modules.Item(i).Attributes), UCase("{UserAllocSuppress}")) <> 0 Then
                            .Serial.Modules.Item(i).UserAllocSuppress = True
                        Else
                            .Serial.Modules.Item(i).UserAllocSuppress = False
                        End If
                        If InStr(UCase(.Serial.Modules.Item(i).Attributes), UCase("{UserAllocUnLimited}")) <> 0 Then
                            .Serial.Modules.Item(i).UserAllocUnlimited = True
                        Else
                            .Serial.Modules.Item(i).UserAllocUnlimited = False
                        End If

                        ' Comparison binds tighter than Or, so this tests the product flag or the
                        ' presence of "{UserPooled}". The flag is only ever set true here and
                        ' relies on the freshly ReDim'd item defaulting to False.
                        If curcon.Item(ConIndex).ProductFlags(LS_ALCHEMY_PRODUCT_FLAG_CONSTANT.lprfProductHasUsers) Or (InStr(UCase(.Serial.Modules.Item(i).Attributes), UCase("{UserPooled}"))) <> 0 Then
                            .Serial.Modules.Item(i).UserConcurrentMode = True
                        End If
                        ' The per-module detail is written only when engine logging is on.
                        If ec.Logging Then
                            LogMessage("", "Id=" & .Serial.Modules.Item(i).ModuleId & " Desc=" & _
                                            .Serial.Modules.Item(i).Description & " ControlTag=" & _
                                            .Serial.Modules.Item(i).ControlTag & vbLf)
                        End If

                    Next i
                End If
            End With

        Catch ex As Exception
            ' An error here can leave the connection's module list partly filled, since earlier
            ' items were already assigned.
            SystemWarning(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub


End Class

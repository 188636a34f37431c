Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Security.Cryptography

'Engine 10

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals


    '===========================================================================================================================
    Friend Function SerialModuleGenerateKey(ByRef ConIndex As Short, ByRef ModuleIndex As Short) As String
        '===========================================================================================================================

        Dim i As Short
        ' Builds a 16-character module key for connection ConIndex and module ModuleIndex out of
        ' two-character checksums from SecretAccessKey: one over LicenseSecure, one over
        ' LicenseHash, five in res and one over LicenseKeySerialId. Nothing random or time-based
        ' is used, so the same module data always gives the same key.
        Dim LicenseKeyFront As String = ""
        Dim LicenseKeyList As String = ""
        Dim LicenseKey As String = ""
        Dim LicenseSecure As String = ""
        Dim LicenseHash As String = ""
        Dim LicenseKeySerialId As String = ""
        Dim SubModuleDetails As String = ""
        Dim UserDetails As String = ""
        Dim AppExpiry As String = ""
        Dim res As String = ""
        Dim tmp As String = ""
        Dim res1 As Integer


        Dim jj As Integer = ConIndex
        Dim kk As Integer = ModuleIndex

        ' The serial id is the serial Id, product code and module id joined with no separators. A
        ' non-zero BrandID adds four digits, e.g. brand 7 gives "0007".
        LicenseKeySerialId = curcon.Item(ConIndex).Serial.Id & curcon.Item(ConIndex).ProductCode & curcon.Item(jj).Serial.Modules.Item(kk).ModuleId


        If curcon.Item(jj).Serial.Modules.Item(kk).BrandID <> 0 Then
            LicenseKeySerialId = LicenseKeySerialId & Format(curcon.Item(jj).Serial.Modules.Item(kk).BrandID, "0000")
        End If


        If curcon.Item(jj).Serial.Modules.Item(kk).LicenseeNo <> "" Then
            LicenseKeyFront = curcon.Item(jj).Serial.Modules.Item(kk).LicenseeNo
        Else
            LicenseKeyFront = ""
        End If

        ' "CC" marks concurrent user mode in the front part, so the mode takes part in the
        ' checksums.
        If curcon.Item(jj).Serial.Modules.Item(kk).UserConcurrentMode = True Then
            LicenseKeyFront = LicenseKeyFront & "CC"
        End If


        '  make license HASh of licensee name and concurrent user entry as hask can not generate these keys
        res1 = 0
        ' For each of the 20 user slots with a non-zero maximum, res1 adds slot, maximum and slot
        ' joined as digits, multiplied by the slot. For example, slot 2 with maximum 5 gives "252"
        ' times 2 = 504, and UserDetails gets the letter that is the slot number past "A", here
        ' "C5". Expiry dates not equal to OADate 0 are appended as yyyyMMdd.
        For i = 1 To 20
            If curcon.Item(jj).Serial.Modules.Item(kk).UserMax(i) <> 0 Then
                res1 = res1 + CInt(Trim(CStr(i)) & Trim(CStr(curcon.Item(jj).Serial.Modules.Item(kk).UserMax(i))) & Trim(CStr(i))) * i
                UserDetails = UserDetails & Chr(Asc("A") + i) & Trim(CStr(curcon.Item(jj).Serial.Modules.Item(kk).UserMax(i)))
            End If
            If curcon.Item(jj).Serial.Modules.Item(kk).AppExpiryDate(i) <> DateTime.FromOADate(0) Then
                AppExpiry = AppExpiry & Format(curcon.Item(jj).Serial.Modules.Item(kk).AppExpiryDate(i), "yyyyMMdd")
            End If
        Next i
        ' The front part ends up as licensee number, optional "CC", the res1 sum, trimmed
        ' licensee, user details, serial id and app expiry dates, in that order.
        LicenseKeyFront = LicenseKeyFront & Trim(CStr(res1)) & Trim(curcon.Item(jj).Serial.Modules.Item(kk).Licensee) & UserDetails & LicenseKeySerialId & AppExpiry


        ' Each enabled sub-module among the 40 adds the checksum of a letter and its number, e.g.
        ' sub-module 1 gives SecretAccessKey("B1"). From 26 on, the letter runs past "Z" into the
        ' following ASCII characters.
        For i = 1 To 40
            If curcon.Item(jj).Serial.Modules.Item(kk).SubModuleEnabled(i) = True Then
                SubModuleDetails = SubModuleDetails & SecretAccessKey(Chr(Asc("A") + i) & Trim(Str(i)))
            End If
        Next i

        ' LicenseKey joins module id, licensee, author product registration, expiry date and the
        ' parts built above. It is only used as the tail of tmp below.
        LicenseKey = Trim(CStr(curcon.Item(jj).Serial.Modules.Item(kk).ModuleId)) & Trim(curcon.Item(jj).Serial.Modules.Item(kk).Licensee) & Trim(curcon.Item(jj).Serial.Modules.Item(kk).AuthorProductRegistration) & Format(curcon.Item(jj).Serial.Modules.Item(kk).ExpiryDate, "yyyyMMdd") & LicenseKeyFront & LicenseKeyList & SubModuleDetails & AppExpiry

        'reset the value with the secret
        res = SecretAccessKey(Trim(curcon.Item(jj).Serial.Modules.Item(kk).Licensee)) & SecretAccessKey(Trim(curcon.Item(jj).Serial.Modules.Item(kk).AuthorProductRegistration)) & SecretAccessKey(Format(curcon.Item(jj).Serial.Modules.Item(kk).ExpiryDate, "yyyyMMdd")) & SecretAccessKey(LicenseKeyFront) & SecretAccessKey(SubModuleDetails)
        ' this is the data that is hashed
        tmp = Trim(curcon.Item(jj).Serial.Modules.Item(kk).Licensee) & Trim(curcon.Item(jj).Serial.Modules.Item(kk).AuthorProductRegistration) & Format(curcon.Item(jj).Serial.Modules.Item(kk).ExpiryDate, "yyyyMMdd") & LicenseKeyFront & LicenseKeyList & SubModuleDetails & LicenseKey

        ' tmp is checksummed in 5-character chunks here and in 10-character chunks below, with a
        ' shorter last chunk when the length is not a multiple. Each chunk adds two characters, so
        ' a 23-character tmp gives 10 characters here and 6 below.
        LicenseSecure = ""
        For i = 1 To Len(tmp) Step 5
            LicenseSecure = LicenseSecure & SecretAccessKey(Mid(tmp, i, 5))
        Next i

        LicenseHash = ""
        For i = 1 To Len(tmp) Step 10
            LicenseHash = LicenseHash & SecretAccessKey(Mid(tmp, i, 10))
        Next i

        ' Each SecretAccessKey result is two characters and res holds five of them, so the key is
        ' always 2 + 2 + 10 + 2 = 16 characters.
        SerialModuleGenerateKey = SecretAccessKey(LicenseSecure) & SecretAccessKey(LicenseHash) & res & SecretAccessKey(LicenseKeySerialId)
    End Function





    ''' <summary>
    ''' Returns the upper-cased name of the primary database server, or "" when it cannot be found
    ''' or an error occurs.
    ''' </summary>
    Public Function GetServerName() As String
        Dim rs1 As IDataReader = Nothing
        Dim sqlstr As String = ""
        GetServerName = ""

        Try

            Select Case ConnectGetEnginePrimary()

                Case csEngineConstants.LS_CONNECTION.IS_MSSQL

                    'read the query that returns the server name from the config
                    If JetConfigFind("MISC", LS_CONNECTION_PLATFORM_MSSQL, "ServerName", "", sqlstr, True) Then
                        SystemWarning("SystemGetServerName", "missing config key MISC,MS-SQL,ServerName")
                    Else
                        ' The config value is the SQL to run, and a True return from JetConfigFind
                        ' above means the key is missing. Only the first column of the first row
                        ' is taken, and no row leaves the name empty.
                        ConnectOpenIDataReaderPrimary(rs1, sqlstr)
                        If rs1.Read() = False Then
                            GetServerName = ""
                        Else
                            GetServerName = Trim(rs1.Item(0))
                        End If
                        sql_IDataReaderClose(rs1)

                        ' An empty result falls back to the server in the DSN of the primary
                        ' connection. A DSN server of "(local)", in any case, is replaced by the
                        ' computer name.
                        If GetServerName = "" Then
                            LogMessage("WARNING", "failed to get Server name using " & sqlstr & " will try DSN registry next")
                            If DSNGetServerIfPossible(curcon.Item(curcon.PrimaryIndex).DSN, GetServerName) Then
                                LogMessage("ERROR", "can't find Server name from DSN registry")
                            End If

                            'a DSN pointing to (local) means the computer name is used
                            If UCase(GetServerName) = "(LOCAL)" Then
                                'find the computer name
                                LogMessage("", "DSN was (Local) so use computer name " & GetComputerNameRaw())
                                GetServerName = GetComputerNameRaw()
                            End If
                        End If
                    End If
                ' For Oracle the config key is only checked for presence, and the name stays
                ' empty. Other engines match no Case and also give "".
                Case csEngineConstants.LS_CONNECTION.IS_ORACLE
                    If JetConfigFind("MISC", LS_CONNECTION_PLATFORM_ORACLE, "ServerName", "", sqlstr, True) Then
                        SystemWarning("SystemGetServerName", "missing config key MISC,ORACLE,ServerName")
                    Else
                        GetServerName = ""
                    End If
            End Select

            'for every sing server option get the server name in upper case
            GetServerName = UCase(GetServerName)
            LogMessage("GetServerName", "Name=" & GetServerName)


        Catch ex As Exception
            ' The reader is closed here too, since an exception can skip the close above.
            sql_IDataReaderClose(rs1)
            GetServerName = ""
        End Try

    End Function

    Friend Function SecretOpenGateLevel1() As String
        'ok to move to section as dll
        Return "196463696"
    End Function

    Friend Function SecretOpenGateLevel2() As String
        'ok to move to section as dll not this
        Return "93426438"
    End Function

    ''' <summary>
    ''' Reverses SecretCode: it first undoes the swaps, which are their own inverse, then walks the
    ''' string backwards and maps each character back. Empty input gives "".
    ''' </summary>
    Friend Function SecretDecode(ByVal Buffer As String) As String
        '###################################################################################################
        Dim i As Integer
        Dim res As String = ""
        Dim tmp As String = ""
        Dim c As String = ""
        Dim j As Integer

        If Buffer = "" Then
            SecretDecode = ""
            Exit Function
        End If


        '################################################ 2 ############################
        tmp = Buffer
        ' In each full group of three characters the first and third swap places, e.g. "abcdef"
        ' becomes "cbafed". One or two trailing characters stay where they are.
        For i = 1 To Len(Buffer) Step 3
            If i + 2 <= Len(Buffer) Then
                c = Mid(tmp, i, 1)
                Mid(tmp, i, 1) = Mid(tmp, i + 2, 1)
                Mid(tmp, i + 2, 1) = c
            End If
        Next i


        '################################################ 1 ############################
        For i = Len(Buffer) To 1 Step -1
            ' Each mapping is the inverse of the one in SecretCode: "@" to "^" go to "~" down to
            ' "`", "`" to "~" go to ">" down to " ", and " " to ">" go to "^" down to "@".
            ' Characters outside these ranges, such as "?" and "_", pass through.
            c = Mid(tmp, i, 1)
            Select Case c
                Case "@" To "^"
                    j = 94 - Asc(c)
                    c = Chr(96 + j)

                Case "`" To "~"
                    j = 126 - Asc(c)
                    c = Chr(32 + j)

                Case " " To ">"
                    j = 62 - Asc(c)
                    c = Chr(64 + j)

            End Select
            res = res & c
        Next i

        SecretDecode = res

    End Function





    ''' <summary>
    ''' Encodes by walking Buffer backwards and mapping each character into a mirrored range, then
    ''' swapping the first and third character of each full group of three. For example "AB" becomes
    ''' "&lt;=", which SecretDecode turns back into "AB".
    ''' </summary>
    Friend Function SecretCode(ByVal Buffer As String) As String
        '###################################################################################################
        Dim i As Integer
        Dim res As String
        Dim tmp As String
        Dim c As String
        Dim j As Integer

        res = ""
        tmp = ""
        If Buffer = "" Then
            SecretCode = ""
            Exit Function
        End If

        For i = Len(Buffer) To 1 Step -1
            tmp = Mid(Buffer, i, 1)
            Select Case tmp

                ' "@" to "^" become ">" down to " ", "`" to "~" become "^" down to "@", and " " to
                ' ">" become "~" down to "`". Any other character is kept.
                Case "@" To "^"
                    j = 94 - Asc(tmp)
                    tmp = Chr(32 + j)

                Case "`" To "~"
                    j = 126 - Asc(tmp)
                    tmp = Chr(64 + j)

                Case " " To ">"
                    j = 62 - Asc(tmp)
                    tmp = Chr(96 + j)

            End Select
            res = res & tmp
        Next i

        ' The swap runs after the reversal, which is why SecretDecode swaps first.
        For i = 1 To Len(Buffer) Step 3
            If i + 2 <= Len(Buffer) Then
                tmp = Mid(res, i, 1)
                Mid(res, i, 1) = Mid(res, i + 2, 1)
                Mid(res, i + 2, 1) = tmp
            End If
        Next i
        SecretCode = res
    End Function

    ''' <summary>
    ''' Any key that SecretLsEngineKey does not accept shows a message, unless running silently, and
    ''' then raises error 9032.
    ''' </summary>
    Friend Sub SecretDevelopmentKeyCheck(ByRef DevelopmentKey As String)
        'Check for development key is valid
        '############################################################################################
        If SecretLsEngineKey(DevelopmentKey) <> "OK" Then
            If Not ec.SilentRunning Then
                MsgBox("Invaild Development Key", MsgBoxStyle.Critical, "oSystem.Start Error")
            End If
            RaiseError(9032, "", "Invaild development key")
        End If

    End Sub


    ''' <summary>
    ''' "&lt;CREATE&gt;" makes a new seven-character key: a random character from SecretKey, then a
    ''' second one followed by the checksum of the two, then a third one followed by the checksum of
    ''' all five characters so far. Any other Key is checked by rebuilding it from its characters 1,
    ''' 2 and 5, the positions of those random characters; it must match in full, and "OK" or
    ''' "FAILED" is returned.
    ''' </summary>
    Private Function SecretLsEngineKey(ByRef Key As String) As String
        '############################################################################################
        Dim i As Short
        Dim SecretKey As String = ""
        Dim NewKey As String = ""
        Dim KeyLen As Short
        Dim l As Short

        SecretKey = "1DDD0SEG4IDQ2GL8PEB1ZOJ6UL6NS2CHNN9"

        KeyLen = Len(SecretKey)

        Select Case Key

            Case "<CREATE>"
                Dim rndByte(0) As Byte
                Using rng As New RNGCryptoServiceProvider()
                    For i = 1 To 3
                        rng.GetBytes(rndByte)
                        ' rndByte(0) Mod KeyLen gives an index from 0 to KeyLen - 1, and the +1
                        ' keeps Mid within SecretKey.
                        NewKey = NewKey & Mid(SecretKey, (rndByte(0) Mod KeyLen) + 1, 1)
                        If i > 1 Then NewKey = NewKey & SecretAccessKey(NewKey)
                    Next i
                End Using
                SecretLsEngineKey = NewKey
                Exit Function

            Case Else
                For i = 1 To 3
                    Select Case i
                        Case 1 : NewKey = NewKey & Mid(Key, i, 1)
                        Case 2 : NewKey = NewKey & Mid(Key, 1 + 1, 1)
                        Case 3 : NewKey = NewKey & Mid(Key, 1 + 4, 1)
                    End Select
                    If i > 1 Then NewKey = NewKey & SecretAccessKey(NewKey)
                Next i
                ' The rebuilt key is at least four characters and never equals a Key shorter or
                ' longer than seven, so such keys always fail.
                SecretLsEngineKey = xif(NewKey <> Key, "FAILED", "OK")

        End Select

    End Function


    ''' <summary>
    ''' XORs the character codes of the trimmed Buffer, with the digits 0, 1, 2, 3, 5, 7 and 9
    ''' replaced by fixed values. The result is returned as two hex digits with each "0" shown as
    ''' "*", e.g. "AB" gives 65 Xor 66 = 3, "03", then "*3". XOR ignores order, so "BA" gives the
    ''' same, and a repeated pair cancels: "AA" gives "**".
    ''' </summary>
    Private Function SecretAccessKey(ByRef Buffer As String) As String
        '############################################################################################
        ' Encode to a two character hex checksum, zeros replaced by *
        '############################################################################################
        Dim i As Integer
        Dim num As Integer
        Dim Tmp As String = ""
        Dim c As String = ""

        Tmp = Trim(Buffer)

        For i = 1 To Len(Tmp)
            c = Mid(Tmp, i, 1)
            Select Case c

                Case "0" : num = num Xor 10
                Case "1" : num = num Xor 131
                Case "2" : num = num Xor 26
                Case "3" : num = num Xor 143
                Case "5" : num = num Xor 205
                Case "7" : num = num Xor 227
                Case "9" : num = num Xor 249
                ' Characters above "~" in binary order are left out of the checksum.
                Case Is > "~"
                    'characters above ~ are skipped
                Case Else : num = num Xor Asc(c)
            End Select

        Next


        If num > 255 Then
            SecretAccessKey = "**"
        Else
            c = Right("00" & Hex(num), 2)
        End If

        ' Every "0" in the two digits becomes "*", so the result never holds a zero.
        Do Until InStr(1, c, "0") = 0
            Mid(c, InStr(1, c, "0"), 1) = "*"
        Loop

        SecretAccessKey = c

    End Function


    ''' <summary>
    ''' Single-character checksum: each character of the trimmed, upper-cased Buffer that appears in
    ''' Key1 XORs its 1-based position there into num, and other characters are ignored. num then
    ''' picks the character at position num + 1 in Key2, e.g. "A" is the 12th character of Key1, so
    ''' it gives the 13th of Key2.
    ''' </summary>
    Private Function SecretAccessKey2(ByRef Buffer As String) As String
        '############################################################################################
        ' Encode to a single character checksum
        '############################################################################################
        Dim Key1 As String
        Dim Key2 As String
        Dim i As Integer
        Dim c As String
        Dim pos As Integer
        Dim num As Integer
        Dim tmp As String

        tmp = Trim(UCase(Buffer))
        Key1 = "-0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ/"
        Key2 = "<@23456789&ABCDEFGH?JK$MN/PQRSTUVWXYZ+abcdefghijk%mn=pqrstuvwxyz>"

        For i = 1 To Len(tmp)
            c = Mid(tmp, i, 1)
            pos = InStr(Key1, c)
            If (pos <> 0) Then num = num Xor pos
        Next i

        If num > 64 Then
            SecretAccessKey2 = "*"
        Else
            SecretAccessKey2 = Mid(Key2, num + 1, 1)
        End If

    End Function

    ''' <summary>
    ''' Writes nothing to disk. It builds FileBuffer as the marker line, an encrypted header line
    ''' and each line of Filename encrypted, all ending in CRLF, and returns False on success or
    ''' True, after a warning, on any error.
    ''' </summary>
    Friend Function FileLoadAndEnCrypt(ByRef Filename As String, ByRef FileBuffer As String, ByRef Password As String) As Boolean
        '###################################################################################################
        ' LoadFileIntoMemory

        Dim res As Boolean
        Dim t_line As String = ""
        Dim t_buffer As String = ""
        Dim file_index As Short

        On Error GoTo FileError

        ' The header holds the password right-aligned in 20 characters (a longer one keeps only
        ' its last 20), the current time, Timer and trailing tabs. FileLoadAndDeCrypt takes the
        ' text before the first tab, trimmed, as the password.
        FileBuffer = "/*DRAVOZO-19630523*/" & Chr(13) & Chr(10) & FileEnCrypt(Right(Space(20) & Password, 20) & Chr(9) & Format(Now, "yyyy-MM-dd HH\:mm\:ss") & Chr(9) & DateAndTime.Timer & Chr(9) & Chr(9) & Chr(9)) & Chr(13) & Chr(10)

        LogMessage("FileLoadAndEnCrypt", Filename)
        file_index = FreeFile()

        FileOpen(file_index, Filename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Do While Not EOF(file_index)
            t_line = LineInput(file_index)
            t_buffer = t_buffer & FileEnCrypt(t_line) & Chr(13) & Chr(10)
            ' Lines gather in t_buffer and move into FileBuffer in blocks of over 4000 characters,
            ' so most appends work on the short string.
            If Len(t_buffer) > 4000 Then
                FileBuffer = FileBuffer & t_buffer
                t_buffer = ""
            End If
        Loop
        FileBuffer = FileBuffer & t_buffer
        FileClose(file_index)

        Exit Function

FileError:

        FileLoadAndEnCrypt = True
        LogMessage("WARNING", "FileLoadAndEnCrypt Error reading file " & Filename & Chr(10) & Err.Number & " " & Err.Description)
    End Function

    ''' <summary>
    ''' Reads Filename, or Filename &amp; ".LSX" when it is not found, into FileBuffer as CRLF
    ''' lines, decrypting them when the first line is the marker written by FileLoadAndEnCrypt.
    ''' Returns False on success, and True on a wrong password, on a header without a tab (except
    ''' under Mono) or on a read error.
    ''' </summary>
    Friend Function FileLoadAndDeCrypt(ByRef Filename As String, ByRef FileBuffer As String,
                                       ByRef Password As String, ByRef ShowPasswordError As Boolean, ByRef IgnorPassword As Boolean) As Boolean
        '###################################################################################################
        ' LoadFileIntoMemory

        Dim res As Boolean

        Dim sr As System.IO.StreamReader = Nothing 'declare a file object

        FileBuffer = ""


        Try

            Dim tempLine As String = ""
            Dim password_found As String = ""
            Dim tempBuffer As String = ""
            Dim res_pwd As Boolean
            Dim line As Integer = 0
            Dim tab_pos As Integer


            ' Filename is ByRef, so the caller sees the groomed path.
            Filename = FilePathGroom(Filename, False)
            LogMessage("FileLoadAndDeCrypt", Filename)

            If FileExistsCheck(Filename) = csEngineConstants.LS_LIBRARY.FILE_EXISTS Then
                sr = File.OpenText(Filename)
            Else
                sr = File.OpenText(Filename & ".LSX")
            End If

            Do While sr.Peek() <> -1 'while there's lines left in the text file, do this again and again.
                line = line + 1
                tempLine = sr.ReadLine()
                Select Case line
                    Case 1
                        ' Without the marker the whole file, first line included, is copied as
                        ' plain text.
                        res_pwd = (Trim(tempLine) = "/*DRAVOZO-19630523*/")
                        If Not res_pwd Then tempBuffer = tempBuffer & tempLine & Chr(13) & Chr(10)
                    Case 2
                        If res_pwd Then
                            tempLine = FileDeCrypt(tempLine)
                            tab_pos = InStr(tempLine, Chr(9))
                            If tab_pos Then
                                password_found = Trim(Left(tempLine, tab_pos - 1))

                                ' The password check ignores case and surrounding spaces, and
                                ' IgnorPassword skips it. A mismatch returns True with FileBuffer
                                ' still empty.
                                If Trim(UCase(Password)) <> UCase(password_found) And Not IgnorPassword Then
                                    If ShowPasswordError AndAlso Not ec.SilentRunning Then MsgBox(TranslateMes("@INVALID_PWD", Nothing, Nothing, Nothing, Nothing, Nothing), MsgBoxStyle.Information)
                                    'return TRUE must be read only error
                                    Return True
                                End If
                            Else
                                ' Under Mono a header without a tab only shows a debug box, and
                                ' reading goes on.
                                If IsMONO() Then
                                    IsMonoDebug("Corrup file not tab found" & vbLf & Filename, "FileLoadAndDeCrypt")
                                Else
                                    LogMessage("FileLoadAndDeCrypt", "Corrup file not tab found")
                                    Return True
                                End If
                            End If
                        Else
                            tempBuffer = tempBuffer & tempLine & Chr(13) & Chr(10)
                        End If
                    Case Else
                        If res_pwd Then
                            tempBuffer = tempBuffer & FileDeCrypt(tempLine) & Chr(13) & Chr(10)
                        Else
                            tempBuffer = tempBuffer & tempLine & Chr(13) & Chr(10)
                        End If
                        ' Same 4000-character batching as in FileLoadAndEnCrypt.
                        If Len(tempBuffer) > 4000 Then
                            FileBuffer = FileBuffer & tempBuffer
                            tempBuffer = ""
                        End If
                End Select
            Loop
            ' An empty file leaves FileBuffer empty and still returns False.
            FileBuffer = FileBuffer & tempBuffer

            Return False 'PASSED ALL TESTS

        Catch e As Exception
            LogMessage("WARNING", "FileLoadAndDeCrypt Error reading file " & Filename & Chr(10) & e.Message)
            IsMonoDebug(e.Message & Chr(10) & Filename, "FileLoadAndDeCrypt")
            Return True
        Finally
            'close the file
            Try
                ' The reader is closed whether reading ended normally, by Return or by an
                ' exception.
                If Not sr Is Nothing Then
                    sr.Close()
                End If
            Catch
                'ignore systems like osystem.stop that close the file in the xml code
            End Try
        End Try

    End Function

    ''' <summary>
    ''' Encodes from the last character to the first, each UTF-16 code as four hex digits, so the
    ''' output is four times as long as Buffer. cyc is always True, so the first branch takes
    ''' positions divisible by 4 and the second takes the other even positions.
    ''' </summary>
    Friend Function FileEnCrypt(ByRef Buffer As String) As String
        Dim Res As New System.Text.StringBuilder("")
        Dim i, c As Integer
        Dim cyc As Boolean

        For i = Len(Buffer) To 1 Step -1

            c = AscW(Mid(Buffer, i, 1))
            Dim Tmp As String = Right("000" & Hex(c), 4)
            cyc = True

            ' For example, "A" (0041) stays "0041" at an odd position. At position 2 or 6 the last
            ' digit moves to the front, giving "1004". At a position divisible by 4 the zeros
            ' become "*" and the digits are reordered to "1**4".
            If cyc = (i Mod 4 = 0) Then
                Tmp = Replace(Tmp, "0", "*")
                Res.Append(Right(Tmp, 1) & Left(Tmp, 2) & Mid(Tmp, 3, 1))
            ElseIf cyc = (i Mod 2 = 0) Then
                Res.Append(Right(Tmp, 1) & Left(Tmp, 3))
            Else
                Res.Append(Tmp)
            End If
        Next
        Return Res.ToString
    End Function


End Class

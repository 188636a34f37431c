Option Strict On

Imports System.IO
Imports System.Text
Imports System.Reflection

Public Class ResourceManager

    ''' <summary>
    ''' GetCallingAssembly is evaluated inside IconGet, so the search runs in the assembly of
    ''' IconGet's caller, not in ResourceManager's own assembly. The Style image is taken from the
    ''' first matching resource. If no resource matches, a diagnostic is logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function IconGet( _
            ByVal ResourceName As String, _
            ByVal Style As IconManager.IconStyle) As Drawing.Icon

        Dim Icon As Drawing.Icon = Nothing

        Dim i As IconManager = IconManagerGet(ResourceName, Assembly.GetCallingAssembly)

        If i Is Nothing Then

            NeedleMain.Debug.Diagnostic( _
                NeedleMain.String.DebugMessageBuild( _
                    "Can't find Resource", _
                    ResourceName))

        Else

            Icon = i.FindIcon(Style)

        End If

        Return Icon

    End Function

    Public Function IconGet( _
            ByVal IconHashTable As Hashtable, _
            ByVal Name As String, _
            ByVal Style As IconManager.IconStyle) As Drawing.Icon

        ' Hash table has keys like 'TC16LARGETREEVIEW"
        ' The name passed to this functions is key base LARGETREEVIEW
        ' The prefix of the style and the name are combined

        Dim Icon As Drawing.Icon = Nothing

        Try

            ' The check ignores case, so "Tree.ICO" and "Tree.ico" both lose their last four
            ' characters.
            If Name.ToUpper.EndsWith(".ICO") = True Then
                Name = Name.Substring(0, Name.Length - 4)
            End If

            Dim Prefix As String = ConvertIconStyleToPrefix(Style)
            If Prefix Is Nothing Then
                Return Nothing
            End If

            Dim NameWithPrefix As String = (Prefix & Name).ToUpper
            ' A Hashtable returns Nothing for an absent key, so a missing icon gives Nothing
            ' rather than an exception. Any exception, such as a Nothing table or name, is
            ' swallowed and also gives Nothing.
            Icon = DirectCast(IconHashTable.Item(NameWithPrefix), Drawing.Icon)

        Catch
        End Try

        Return Icon

    End Function

    ''' <summary>
    ''' Meant for callers that already hold the full key. Only the ".ico" strip and upper-casing are
    ''' applied, so "xp32Tree.ico" looks up "XP32TREE".
    ''' </summary>
    Public Function IconGet( _
            ByVal IconHashTable As Hashtable, _
            ByVal NameWithPrefix As String) As Drawing.Icon

        Dim Icon As Drawing.Icon = Nothing

        Try

            If NameWithPrefix.ToUpper.EndsWith(".ICO") = True Then
                NameWithPrefix = NameWithPrefix.Substring(0, NameWithPrefix.Length - 4)
            End If

            Icon = DirectCast(IconHashTable.Item(NameWithPrefix.ToUpper), Drawing.Icon)

        Catch
        End Try

        Return Icon

    End Function

    ''' <summary>
    ''' Runs the same search as the two-argument overload, in the assembly of this method's caller.
    ''' A miss is logged twice: once inside that overload and once here.
    ''' </summary>
    Public Function IconManagerGet( _
            ByVal ResourceName As String) As IconManager

        Dim Icon As IconManager = Nothing

        Dim i As IconManager = IconManagerGet(ResourceName, Assembly.GetCallingAssembly)

        If i Is Nothing Then

            NeedleMain.Debug.Diagnostic( _
                NeedleMain.String.DebugMessageBuild( _
                    "Can't find Resource", _
                    ResourceName))

        Else

            Icon = i

        End If

        Return Icon

    End Function

    Public Function IconManagerGet( _
            ByVal ResourceName As String, _
            ByVal CallingAssembly As Assembly) As IconManager

        ' On Error Resume Next turns any failure into a silent move to the next line, so this
        ' method does not throw.
        On Error Resume Next

        Dim ResourceNames() As String

        Dim Icon As IconManager = Nothing

        ' Appending ".ico" and then prefixing "." makes the suffix match a whole name segment. For
        ' example, "Tree" becomes ".TREE.ICO", which matches "App.Icons.Tree.ico" but not
        ' "App.Icons.BigTree.ico".
        If Right(ResourceName, 4).ToUpper <> ".ICO" Then
            ResourceName = ResourceName & ".ico"
        End If

        ResourceNames = CallingAssembly.GetManifestResourceNames

        ResourceName = "." & ResourceName.ToUpper

        For i As Integer = 0 To ResourceNames.Length - 1
            ' The first resource in manifest order whose upper-cased name ends with the key wins,
            ' and later matches are ignored.
            If ResourceNames(i).ToUpper.EndsWith(ResourceName) Then
                Icon = New IconManager( _
                    CallingAssembly.GetManifestResourceStream( _
                        ResourceNames(i)))
                If Icon Is Nothing Then
                    NeedleMain.Debug.Diagnostic( _
                        NeedleMain.String.DebugMessageBuild( _
                            "Can't load icon resource", _
                            ResourceNames(i), _
                            Err.Description))
                End If
                Return Icon
            End If
        Next

        NeedleMain.Debug.Diagnostic( _
            NeedleMain.String.DebugMessageBuild( _
                "Can't find resource in assembly", _
                ResourceName, _
                CallingAssembly.FullName))

        Return Icon

    End Function

    ''' <summary>
    ''' The match ignores case and has no leading dot, so "A.TXT" also matches "DATA.TXT". The first
    ''' hit's stream is read whole as text. An empty string means no resource matched.
    ''' </summary>
    Public Function StringGet(ByVal ResourceName As String) As String

        On Error Resume Next

        Dim CallingAssembly As System.Reflection.Assembly
        Dim ResourceNames() As String

        Dim Icon As System.Drawing.Icon = Nothing

        CallingAssembly = Assembly.GetCallingAssembly
        ResourceNames = CallingAssembly.GetManifestResourceNames
        ResourceName = ResourceName.ToUpper

        Dim st As System.IO.StreamReader

        For i As Integer = 0 To ResourceNames.Length - 1
            If ResourceNames(i).ToUpper.EndsWith(ResourceName) Then
                st = New StreamReader(CallingAssembly.GetManifestResourceStream(ResourceNames(i)))
                Return st.ReadToEnd
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Scans every .ico resource in CallingAssembly and stores each style image it holds under its
    ''' prefix plus the base name. Any exception discards the whole table and returns Nothing.
    ''' </summary>
    Public Function IconHashTableGet( _
            ByVal CallingAssembly As Assembly) As Hashtable

        Dim BaseName As String
        Dim m As IconManager
        Dim IconKey As String

        Try
            Dim ResourceNames() As String = CallingAssembly.GetManifestResourceNames
            Dim HashTable As Hashtable = New Hashtable                          ' keyed on Style prefix and Base Name

            For x As Integer = 0 To ResourceNames.Length - 1

                If ResourceNames(x).ToUpper.EndsWith(".ICO") Then

                    ' InStrRev searches backwards from position Length - 4, the last character
                    ' before ".ico", for the dot that starts the base name. For
                    ' "App.Icons.Tree.ico" (length 18) it starts at 14 and finds the dot at 10,
                    ' and Substring(10) gives "Tree.ico".
                    BaseName = ResourceNames(x).Substring( _
                        InStrRev( _
                            ResourceNames(x), _
                            ".", _
                            ResourceNames(x).Length - 4))

                    ' Drops ".ico" to leave "Tree", the key base that becomes, for example,
                    ' "TC16TREE".
                    BaseName = BaseName.Substring(0, BaseName.Length - 4)

                    m = New IconManager( _
                        CallingAssembly.GetManifestResourceStream( _
                            ResourceNames(x)))

                    IconHashTableAppendFromIconManager(HashTable, m, BaseName)

                End If

            Next

            Return HashTable

        Catch ex As Exception
            NeedleMain.Debug.Diagnostic( _
                "Error building Hash Table", _
                ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Tries every IconStyle by casting the integers 0 to count - 1, so it relies on the enum
    ''' values running consecutively from 0. Each image the IconManager finds is stored under its
    ''' prefix plus KeyBase, upper-cased. Styles without a prefix are skipped.
    ''' </summary>
    Public Sub IconHashTableAppendFromIconManager( _
            ByVal IconHashTable As Hashtable, _
            ByVal IconManager As IconManager, _
            ByVal KeyBase As String)

        Dim Icon As Drawing.Icon
        Dim Style As IconManager.IconStyle
        Dim KeyPrefix As String

        For iStyle As Integer = 0 _
            To System.Enum.GetValues(GetType(IconManager.IconStyle)).Length - 1

            Style = CType(iStyle, IconManager.IconStyle)
            Icon = Nothing

            Icon = IconManager.FindIcon(Style)

            If Not Icon Is Nothing Then

                KeyPrefix = ConvertIconStyleToPrefix(Style)

                If KeyPrefix <> "" Then

                    ' The first entry for a key wins and later ones are left out. This also stops
                    ' Hashtable.Add from throwing on duplicates, such as two resources both named
                    ' Tree.ico in different folders.
                    If (IconHashTable.Item((KeyPrefix & KeyBase).ToUpper) Is Nothing) Then

                        IconHashTable.Add( _
                            (KeyPrefix & KeyBase).ToUpper, _
                            Icon)

                    End If

                End If

            End If

        Next iStyle

    End Sub

    ''' <summary>
    ''' Applies the same keying rule to a single icon. Nothing is stored when Icon is Nothing, when
    ''' the style has no prefix, or when the key already exists.
    ''' </summary>
    Public Sub IconHashTableAppendFromIcon( _
            ByVal IconHashTable As Hashtable, _
            ByVal Icon As Drawing.Icon, _
            ByVal KeyBase As String, _
            ByVal IconStyle As IconManager.IconStyle)

        If Not Icon Is Nothing Then

            Dim KeyPrefix As String = ConvertIconStyleToPrefix(IconStyle)

            If KeyPrefix <> "" Then

                If IconHashTable.Item((KeyPrefix & KeyBase).ToUpper) Is Nothing Then
                    IconHashTable.Add((KeyPrefix & KeyBase).ToUpper, Icon)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Loads the IconManager from a file path instead of a resource stream, then keys it exactly as
    ''' resource icons are keyed.
    ''' </summary>
    Public Sub IconHashTableAppendFromFile( _
            ByVal IconHashTable As Hashtable, _
            ByVal FileName As String, _
            ByVal KeyBase As String)

        Dim IconManager As New IconManager(FileName)

        IconHashTableAppendFromIconManager(IconHashTable, IconManager, KeyBase)

    End Sub

    ''' <summary>
    ''' Each key is preceded by a CR-LF, so the result starts with a line break. The order follows
    ''' the Hashtable's enumeration, not the order of insertion.
    ''' </summary>
    Public Function DebugIconHashTableListGet(ByVal IconHashTable As Hashtable) As String

        Dim Keys As System.Collections.IEnumerator
        Dim sb As System.Text.StringBuilder
        Dim Key As String

        Keys = IconHashTable.Keys.GetEnumerator

        sb = New System.Text.StringBuilder

        Do While Keys.MoveNext
            sb.Append(vbCrLf)
            Key = CStr(Keys.Current)
            sb.Append(Key)
        Loop

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Maps each handled style to a four-character key prefix. Any other style is logged and gives
    ''' "", which the append methods treat as a signal not to store the icon.
    ''' </summary>
    Private Function ConvertIconStyleToPrefix( _
            ByVal Style As IconManager.IconStyle) As String

        Select Case Style
            Case IconManager.IconStyle.TrueColour16 : Return "TC16"
            Case IconManager.IconStyle.TrueColour24 : Return "TC24"
            Case IconManager.IconStyle.TrueColour32 : Return "TC32"
            Case IconManager.IconStyle.TrueColour48 : Return "TC48"
            Case IconManager.IconStyle.Xp16 : Return "XP16"
            Case IconManager.IconStyle.Xp24 : Return "XP24"
            Case IconManager.IconStyle.Xp32 : Return "XP32"
            Case IconManager.IconStyle.Xp48 : Return "XP48"
            Case Else
                NeedleMain.Debug.Diagnostic( _
                    "Unhandled icon style", _
                    Style.ToString)
        End Select
        Return ""
    End Function

End Class

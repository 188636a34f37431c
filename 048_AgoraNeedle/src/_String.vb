''' <summary>
''' Stateless text helpers. Every method works only on its arguments.
''' </summary>
Public Class _String

    ''' <summary>
    ''' Wraps Text in Prefix and Suffix, so "abc" gives "&lt;abc&gt;".
    ''' </summary>
    Public Function TagText(ByVal Text As String, Optional ByVal Prefix As String = "<", _
                             Optional ByVal Suffix As String = ">") As String

        'Tag a block of text with the String
        Dim Data As New System.Text.StringBuilder

        Data.Append(Prefix)
        Data.Append(Text)
        Data.Append(Suffix)

        TagText = Data.ToString

    End Function

    ''' <summary>
    ''' Tags each element and joins the results with new lines, with no trailing new line. For
    ''' example {"a","b"} gives "&lt;a&gt;", a new line, then "&lt;b&gt;". An empty array gives "".
    ''' </summary>
    Public Function TagText(ByVal Text() As String, Optional ByVal Prefix As String = "<", _
                            Optional ByVal Suffix As String = ">") As String

        'Tag a block of text with the String
        Dim Data As New System.Text.StringBuilder
        Dim i As Integer

        For i = 0 To Text.Length - 1
            If i <> 0 Then Data.Append(vbNewLine)
            Data.Append(TagText(Text(i), Prefix, Suffix))
        Next i

        TagText = Data.ToString

    End Function

    ''' <summary>
    ''' Puts "&amp;" before the first character that exactly equals AccessKey, so ("File", "F")
    ''' gives "&amp;File". If the key is not found it is appended instead, so ("Save", "X") gives
    ''' "Save (&amp;X)". Blank text gives "" so no key is shown.
    ''' </summary>
    Public Function AccessKeyApply(ByVal Text As String, ByVal AccessKey As Char) As String

        'if no string is displayed, then don't show access key
        If Text Is Nothing Then Return ("")
        If Text.Trim = "" Then Return ("")

        'first try and find the access key in the menu string
        '(This doesn't work on some windows systems!)
        On Error Resume Next
        Dim i As Integer
        Dim TextBuilder As System.Text.StringBuilder

        For i = 0 To Text.Length - 1
            If Text.Chars(i) = AccessKey Then
                '(Add ampersand onto the accesskey
                'Doing it manually as string.insert seems to be
                'missing on at least one PC.  Which I'm guessing
                'is down to localisation
                TextBuilder = New System.Text.StringBuilder
                TextBuilder.Append(Text.Substring(0, i))
                TextBuilder.Append("&")
                TextBuilder.Append(Text.Substring(i))
                Return (TextBuilder.ToString)
            End If
        Next i

        'if we get to here, then the menu item doesn't exist.
        'So let's add the accesskey to the end.
        Return (Text & " (&" & AccessKey & ")")

    End Function

    ''' <summary>
    ''' Reverses AccessKeyApply. "Save (&amp;X)" finds "(&amp;" at 5 and keeps the first 4
    ''' characters, "Save", dropping the space as well. Otherwise only the first ampersand is
    ''' removed. Text must not be Nothing.
    ''' </summary>
    Public Function AccessKeyRemove(ByVal Text As String) As String

        Dim intPosition As Integer

        '(See if the text includes the access key framed in brackets)
        intPosition = Text.IndexOf(New String("(&".ToCharArray))
        If intPosition <> -1 Then
            Return (Text.Substring(0, intPosition - 1))
        End If

        '(See if there's an embedded ampersand)
        intPosition = Text.IndexOf("&")
        If intPosition <> -1 Then
            Return (Text.Remove(intPosition, 1))
        End If

        '(If we get to here, then exit)
        Return (Text)

    End Function

    ''' <summary>
    ''' Keeps order and drops blank or whitespace-only entries. Elements must not be Nothing because
    ''' each one is trimmed. If every entry is blank, counter stays -1 and ReDim gives a zero-length
    ''' array.
    ''' </summary>
    Public Sub ArrayEmptyRemove(ByRef s() As String)

        'Remove all Empty strings from the array.  If nothing left
        'then make the array empty
        Dim s1(s.Length - 1) As String
        Dim counter As Integer = -1
        Dim i As Integer

        'Copy all items that aren't whitespace into the new array
        For i = 0 To s.Length - 1
            If s(i).Trim <> "" Then
                counter += 1
                s1(counter) = s(i)
            End If
        Next i

        'Trim the length of the array down to fit
        ReDim Preserve s1(counter)

        'Return the array
        s = s1

    End Sub

    Public Function DebugMessageBuild(ByVal ParamArray Message() As String) As String

        Dim s As String

        'if there's nothing to display, then exit.
        If Message.Length = 0 Then Return ("")

        'Package the string, placing an extra carriage return at the end
        s = TagText(Message) & vbNewLine

        'Return the composite string
        Return (s)

    End Function

    ''' <summary>
    ''' Joins items with new lines and no trailing new line. Nothing or an empty list gives "".
    ''' </summary>
    Public Function ConvertArrayListToString(ByVal List As ArrayList) As String

        Dim c As Integer
        Dim Data As New System.Text.StringBuilder

        'no point if nothing to convert
        If List Is Nothing Then Return ("")
        If List.Count = 0 Then Return ("")

        'Add the first item
        Data.Append(List.Item(0))

        'Create a string out of the list.
        For c = 1 To (List.Count - 1)
            Data.Append(vbNewLine)
            Data.Append(List.Item(c))
        Next c

        'Return it
        Return (Data.ToString)

    End Function

    Public Function ConvertStringArrayToGenericList(ByVal s() As String) As System.Collections.Generic.List(Of String)

        Dim i As Integer
        Dim List As New System.Collections.Generic.List(Of String)

        'nothing to do here?
        If s Is Nothing Then Return (List)

        'add the array to the list
        For i = 0 To s.Length - 1
            List.Add(s(i))
        Next i

        'Return the list
        Return (List)

    End Function

    ''' <summary>
    ''' Returns the index of the first exact string match, or -1. Errors such as a Nothing list are
    ''' logged and also give -1.
    ''' </summary>
    Public Function FindArrayListIndex(ByVal SearchString As String, ByVal List As ArrayList) As Integer

        ' Search for the index of the selected item.  If it can't find the item, then
        'set the index to -1 (= none selected)
        Dim i As Integer

        Try
            For i = 0 To (List.Count - 1)
                If CStr(List.Item(i)) = SearchString Then
                    FindArrayListIndex = i
                    Exit Function
                End If
            Next i

        Catch ex As Exception
            NeedleMain.Debug.Diagnostic(ex.Message)
        End Try

        Return (-1)

    End Function

    ''' <summary>
    ''' Returns the first List index that matches any search entry. List order decides, not search
    ''' order.
    ''' </summary>
    Public Function FindArrayListIndex(ByVal SearchString As ArrayList, ByVal List As ArrayList) As Integer

        Dim i, j As Integer

        Try
            For i = 0 To (List.Count - 1)
                For j = 0 To (SearchString.Count - 1)
                    If CStr(List.Item(i)) = CStr(SearchString.Item(j)) Then
                        FindArrayListIndex = i
                        Exit Function
                    End If
                Next j
            Next i
        Catch ex As Exception
            NeedleMain.Debug.Diagnostic(ex.Message)
        End Try

        Return (-1)

    End Function

    ''' <summary>
    ''' ("Hello World", 8, 3) gives "Hello...": 5 characters plus 3 dots, never longer than
    ''' SizeRequired. When SizeRequired is at most EllipsesCount, only dots are returned, so
    ''' ("Hello", 2, 3) gives "..".
    ''' </summary>
    Public Function Truncate(ByVal StringToTruncate As String, ByVal SizeRequired As Integer, Optional ByVal EllipsesCount As Integer = 0) As String

        If StringToTruncate Is Nothing Then Return ("")
        If StringToTruncate.Length <= SizeRequired Then Return (StringToTruncate)
        If SizeRequired <= EllipsesCount Then Return (New String("."c, SizeRequired))
        Return (StringToTruncate.Substring(0, SizeRequired - EllipsesCount) & New String("."c, EllipsesCount))

    End Function

    ''' <summary>
    ''' CR then LF becomes "{cr}{lf}", so the text stays on one line but the breaks are still
    ''' visible.
    ''' </summary>
    Public Function ConvertMultilineToSingleLine(ByVal Data As String) As String

        Dim s As String

        s = Data
        'Change returns to something literal that can still be read.
        s = s.Replace(vbCr, "{cr}")
        s = s.Replace(vbLf, "{lf}")

        'return the string
        Return (s)

    End Function

    ''' <summary>
    ''' The fraction digits are parsed as a number, so 12.34 gives 34.
    ''' </summary>
    Public Sub DecimalSplit(ByVal Number As Decimal, ByRef WholePart As Long, ByRef DecimalPart As Integer)

        'Overload to return an integer instead of a string
        Dim strDecimalPart As String = "0"

        Call DecimalSplit(Number, WholePart, strDecimalPart)
        'keep only as many leading fraction digits as an Integer can hold
        Do While CDec(strDecimalPart) > Integer.MaxValue
            strDecimalPart = strDecimalPart.Substring(0, strDecimalPart.Length - 1).TrimEnd("0"c)
        Loop
        DecimalPart = CInt(strDecimalPart)

    End Sub

    ''' <summary>
    ''' For 12.340, WholePart is 12 and the fraction 0.340 becomes "340" and then "34". The fraction
    ''' digits never carry a sign.
    ''' </summary>
    Public Sub DecimalSplit(ByVal Number As Decimal, ByRef WholePart As Long, ByRef DecimalPart As String)

        'Split a decimal number in two parts:
        '1.Whole Part
        '2.Decimal Part
        'There are two reasons for doing this over simple casting
        '1.To set the places if required
        '2.Faster

        Dim dblDecimal As Decimal
        Dim strDecimalPart As String

        ' Fix truncates toward zero, so -12.34 gives -12, not -13.
        WholePart = Fix(Number)
        dblDecimal = Number - WholePart
        strDecimalPart = dblDecimal.ToString

        'Only manipulate if there's a decimal part
        If strDecimalPart <> "0" Then
            'remove leading zeros
            If (Number >= 0) Then
                ' Skips "0" and a one-character decimal separator.
                strDecimalPart = strDecimalPart.Substring(2, strDecimalPart.Length - 2)
            Else
                ' Skips "-0" and the separator.
                strDecimalPart = strDecimalPart.Substring(3, strDecimalPart.Length - 3)
            End If

            'trailing zeros wouldn't be shown.
            Do While strDecimalPart.EndsWith("0")
                strDecimalPart = strDecimalPart.Substring(0, strDecimalPart.Length - 1)
            Loop

            ' 12.00 leaves 0.00, whose digits are all zeros and strip to nothing.
            If strDecimalPart = "" Then
                DecimalPart = "0"
            Else
                DecimalPart = strDecimalPart
            End If
        Else
            DecimalPart = "0"
        End If

    End Sub

    ''' <summary>
    ''' "Title" gives a line of five dashes, "Title", then five more dashes. The banner width is
    ''' Text.Length, which includes spaces and any line breaks.
    ''' </summary>
    Public Function Bannerise(ByVal Text As String, Optional ByVal BannerCharacter As Char = "-"c) As String

        'surround text with a mask of characters.

        'no point doing anything if no text is displayed
        If Text Is Nothing Then Return ("")
        If Text.Trim = "" Then Return ("")

        Return (New String(BannerCharacter, Text.Length) & vbNewLine & _
                Text & vbNewLine & New String(BannerCharacter, Text.Length))

    End Function

End Class

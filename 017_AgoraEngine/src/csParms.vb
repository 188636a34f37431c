' Packs code/value pairs into one comma-separated string of Code=Value entries and parses such a
' string back into a cursor of entries. Add appends one entry to a caller-held buffer and escapes
' commas, quotes, CR and LF in the value as brace tokens. Find splits a buffer on commas, restores
' those characters, splits each entry at its first equals sign, and fills three parallel arrays.
' After Find the cursor starts at entry 1, and Eof, MoveNext, Code, Value and FormatError walk it;
' Clear empties the state.
Option Explicit On

'************************************************
<System.Runtime.InteropServices.ProgId("RenverexParms_NET.csParms")> Public Class csParms
    Private ParmsBuffer As String
    ''' <summary>
    ''' ParmsCurrent is the 1-based cursor into the arrays; Find sets it to 1 and Clear sets it to
    ''' 0.
    ''' </summary>
    Private ParmsCurrent As Short
    ''' <summary>
    ''' ParmsCount is the number of parsed entries; entries occupy slots 1 to ParmsCount, and Find
    ''' never fills slot 0.
    ''' </summary>
    Private ParmsCount As Short
    ''' <summary>
    ''' ParmsMax is the upper bound shared by the three arrays below; 0 means they have not been
    ''' allocated yet.
    ''' </summary>
    Private ParmsMax As Short
    ''' <summary>
    ''' ParmsValue, ParmsCode and ParmsError are parallel: the same index holds one entry's value,
    ''' code and format flag.
    ''' </summary>
    Private ParmsValue() As String
    Private ParmsCode() As String
    Private ParmsError() As Short
    '*
    Const LS_PARM_DELIMITER As String = ","
    Const LS_PARM_QUOTE As String = """"
    Const LS_PARM_CR As String = vbCr
    Const LS_PARM_LF As String = vbLf
    '*
    Const LS_PARM_IMBEDDED_DELIMITER As String = "{Cm}"
    Const LS_PARM_IMBEDDED_QUOTE As String = "{Qt}"
    Const LS_PARM_IMBEDDED_CR As String = "{Cr}"
    Const LS_PARM_IMBEDDED_LF As String = "{Lf}"
    '************************************************
    Sub Clear()
        ParmsBuffer = ""
        ParmsCount = 0
        ParmsCurrent = 0
        ' The arrays stay unallocated until the first RedimParmArray, so indexing them here would
        ' fail; the loop then blanks every slot from 0 to ParmsMax, unused ones included.
        If ParmsMax = 0 Then
            Exit Sub
        End If
        '*
        Dim count As Short
        For count = 0 To ParmsMax
            ParmsValue(count) = ""
            ParmsCode(count) = ""
            ParmsError(count) = 0
        Next
    End Sub
    '************************************************
    Sub Add(ByRef Buffer As String, ByRef Code As String, ByRef Value As Object)
        Dim xValue As String
        ' Booleans become -1 or 0 through CShort and dates become yyyy-MM-dd; Find hands
        ' everything back as a String.
        Select Case VarType(Value)
            Case VariantType.String
                xValue = Value
            Case VariantType.Date
                xValue = Format(Value, "yyyy-MM-dd")
            Case VariantType.Boolean
                xValue = CType(CShort(Value), String)
            Case Else
                xValue = CType(Value, String)
        End Select
        '*
        If InStr(xValue, LS_PARM_DELIMITER) <> 0 Then
            xValue = Replace(xValue, LS_PARM_DELIMITER, LS_PARM_IMBEDDED_DELIMITER)
        End If
        '*
        If InStr(xValue, LS_PARM_QUOTE) <> 0 Then
            xValue = Replace(xValue, LS_PARM_QUOTE, LS_PARM_IMBEDDED_QUOTE)
        End If
        '*
        If InStr(xValue, LS_PARM_CR) <> 0 Then
            xValue = Replace(xValue, LS_PARM_CR, LS_PARM_IMBEDDED_CR)
        End If
        '*
        If InStr(xValue, LS_PARM_LF) <> 0 Then
            xValue = Replace(xValue, LS_PARM_LF, LS_PARM_IMBEDDED_LF)
        End If
        '*
        If Buffer = "" Then
            Buffer = Code & "=" & xValue
        Else
            Buffer = Buffer & "," & Code & "=" & xValue
        End If
        Exit Sub
    End Sub
    '************************************************
    Function Find(ByRef Buffer As String) As Short
        ParmsBuffer = Buffer
        Dim xBuffer As String
        '*Returns 0 if no format errors
        '*Returns -1 if any format errors
        Find = 0
        '*
        xBuffer = Buffer
        ParmsCount = 0
        ParmsCurrent = 1
        ' An empty buffer yields no entries and returns 0; RedimParmArray is called only so that
        ' slot 1 exists before it is blanked, and ParmsCount is then set back to 0.
        If Buffer = "" Then
            RedimParmArray()
            ParmsValue(1) = ""
            ParmsCode(1) = ""
            ParmsError(1) = 0
            ParmsCount = 0
            Exit Function
        End If
        '* 
        If Left(xBuffer, 1) <> LS_PARM_DELIMITER Then
            xBuffer = LS_PARM_DELIMITER & xBuffer
        End If
        '*
        If Right(xBuffer, 1) <> LS_PARM_DELIMITER Then
            xBuffer = xBuffer & LS_PARM_DELIMITER
        End If
        '*
        Dim ParmValue As String
        Dim Start As Short
        Start = 1
        Do
            ' Trace for ,A=1,B=2,: Start 1 and EndOfParm 5 give A=1; Start 2 finds 5 and EndOfParm
            ' 9 gives B=2; Start 6 finds 9, the last character, and the loop ends with two
            ' entries.
            Start = InStr(Start, xBuffer, LS_PARM_DELIMITER)
            '*
            Dim EndOfParm As Short
            EndOfParm = InStr((Start + 1), xBuffer, LS_PARM_DELIMITER)
            '*
            If Start = Len(xBuffer) Or Start = 0 Then
                Exit Do
            End If
            '*
            If EndOfParm = (Start + 1) Then
                ParmValue = ""
            Else
                ParmValue = Mid(xBuffer, Start + 1, EndOfParm - Start - 1)
                '*
                If InStr(ParmValue, LS_PARM_IMBEDDED_DELIMITER) Then
                    ParmValue = Replace(ParmValue, LS_PARM_IMBEDDED_DELIMITER, LS_PARM_DELIMITER)
                End If
                '*
                If InStr(ParmValue, LS_PARM_IMBEDDED_QUOTE) Then
                    ParmValue = Replace(ParmValue, LS_PARM_IMBEDDED_QUOTE, LS_PARM_QUOTE)
                End If
                '*
                If InStr(ParmValue, LS_PARM_IMBEDDED_CR) Then
                    ParmValue = Replace(ParmValue, LS_PARM_IMBEDDED_CR, LS_PARM_CR)
                End If
                '*
                If InStr(ParmValue, LS_PARM_IMBEDDED_LF) Then
                    ParmValue = Replace(ParmValue, LS_PARM_IMBEDDED_LF, LS_PARM_LF)
                End If
            End If
            '*
            RedimParmArray()
            ParmsError(ParmsCount) = ParmsBreakUp _
            (ParmValue _
             , ParmsCode(ParmsCount) _
             , ParmsValue(ParmsCount) _
             )
            '*
            If ParmsError(ParmsCount) Then
                Find = -1
            End If
            '*
            Start = Start + 1
        Loop
        '*
        Exit Function
    End Function
    '************************************************
    Private Sub RedimParmArray()
        ' Grows all three arrays together by five slots whenever ParmsCount passes ParmsMax: the
        ' first call takes ParmsMax from 0 to 5, the sixth entry takes it to 10, and ReDim
        ' Preserve keeps earlier entries.
        ParmsCount = ParmsCount + 1
        If ParmsCount <= ParmsMax Then
            Exit Sub
        End If
        '*
        'Performs a resize in chunks of 5
        ParmsMax = ParmsMax + 5
        ReDim Preserve ParmsValue(ParmsMax)
        ReDim Preserve ParmsCode(ParmsMax)
        ReDim Preserve ParmsError(ParmsMax)
        '*
        Exit Sub
    End Sub
    '************************************************
    Function Count() As Short
        Count = ParmsCount
    End Function
    '************************************************
    Function Eof() As Boolean
        ' True once MoveNext has passed the last entry or when nothing was parsed; after Clear,
        ' Current is 0, but a Count of 0 still makes this True.
        Eof = ParmsCurrent > ParmsCount Or ParmsCount = 0
    End Function
    '************************************************
    Public ReadOnly Property FormatError() As Short
        Get
            ' Reads the slot at ParmsCurrent without a range check, so callers test Eof first; the
            ' same holds for Code and Value.
            With Me
                FormatError = .ParmsError(.ParmsCurrent)
            End With
        End Get
    End Property
    '************************************************
    Public ReadOnly Property Code() As String
        Get
            With Me
                Code = .ParmsCode(.ParmsCurrent)
            End With
        End Get
    End Property
    '************************************************
    Public ReadOnly Property Value() As Object
        Get
            With Me
                ' Typed Object but always holds the stored String, so numbers and dates added
                ' through Add come back as text.
                Value = .ParmsValue(.ParmsCurrent)
            End With
        End Get
    End Property
    '************************************************
    Sub MoveNext()
        ' No upper bound is enforced here; Eof reports when the cursor has moved past Count.
        With Me
            .ParmsCurrent = .ParmsCurrent + 1
        End With
    End Sub
    '************************************************
    Private Function ParmsBreakUp _
    (ByRef Buffer As String _
    , ByRef Code As String _
    , ByRef Value As String _
    ) As Short

        Dim xBuffer As String
        xBuffer = Buffer
        Dim ParmLen As Short
        ' Splitting at the first equals sign lets a value contain one, so A=b=c gives code A and
        ' value b=c.
        ParmLen = InStr(xBuffer, "=")
        '*
        If ParmLen = 0 Then
            '* its just a STOP or GO without a value
            Code = xBuffer
            Value = ""
            ParmsBreakUp = -1
            Exit Function
        ElseIf ParmLen = 1 Then
            Code = ""
            '* its just a pure value without a code
        Else
            Code = Left(xBuffer, ParmLen - 1)
        End If
        '*
        If ParmLen = Len(xBuffer) Then
            Value = ""
        Else
            Value = Mid(xBuffer, ParmLen + 1)
        End If
        '*
        ParmsBreakUp = 0
        Exit Function
    End Function
End Class
'************************************************
'************************************************

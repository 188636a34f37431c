''' <summary>
''' Runs macros in the current Excel instance through Application.Run, using names prefixed
''' "LsAgXLB.". Each member first returns False, an empty string or 0 when
''' SytarelMain.oExcel.Application is Nothing. The property reads use On Error Resume Next, so a
''' failing macro falls through to that same default. The log-on functions return False on any
''' exception and True otherwise. IsLoggedOn is true only when the UserName macro returns non-empty
''' text. Password decodes the macro's text with a fixed seed. It then reads a hex length from
''' offset 3, stripping trailing S characters, and returns that many characters of the four at
''' offset 14 followed by everything from offset 32.
''' </summary>
Public Class VisionXL

    Public ReadOnly Property IsLoggedOn() As Boolean
        Get
            If SytarelMain.oExcel.Application Is Nothing Then Return False
            Return Me.UserName <> ""
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            If SytarelMain.oExcel.Application Is Nothing Then
                Return ""
            Else
                On Error Resume Next
                Return CStr(SytarelMain.oExcel.Application.Run("LsAgXLB" & ".UserName"))
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Dim s As String = ""
            If SytarelMain.oExcel.Application Is Nothing Then
                Return s
            Else
                On Error Resume Next
                s = CStr(SytarelMain.oExcel.Application.Run("LsAgXLB" & ".Password"))
            End If
            If s = "" Then Return s
            Dim Seed As String = "196463696"
            Dim sDecoded As String = SytarelMain.oAgora.Direct.LocalClient.Engine.Library.PasswordDecode(Seed, s)
            If sDecoded = "" Then Return ""
            Dim sCount As String
            Dim sHex As String
            sCount = sDecoded.Substring(3, 3)
            While sCount.EndsWith("S")
                sCount = SytarelMain.oNeedle.String.Truncate(sCount, sCount.Length - 1, 0)
            End While
            sHex = "&h" & sCount
            Return (sDecoded.Substring(14, 4) & sDecoded.Substring(32)).Substring(0, CInt(sHex))
        End Get
    End Property

    Public ReadOnly Property Language() As Integer
        Get
            If SytarelMain.oExcel.Application Is Nothing Then
                Return 0
            Else
                On Error Resume Next
                Return CInt(SytarelMain.oExcel.Application.Run("LsAgXLB" & ".Language"))
            End If
            Return 0
        End Get
    End Property

    Public Function LogOn() As Boolean
        If SytarelMain.oExcel.Application Is Nothing Then Exit Function
        Try
            SytarelMain.oExcel.Application.Run("LsAgXLB" & ".Logon")
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function LogOff() As Boolean
        If SytarelMain.oExcel.Application Is Nothing Then Exit Function
        Try
            SytarelMain.oExcel.Application.Run("LsAgXLB" & ".Logoff")
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function LogOnSilent(ByVal UserName As String, _
                                ByVal Password As String, _
                                ByVal Language As Integer) As Boolean
        If SytarelMain.oExcel.Application Is Nothing Then Exit Function
        Try
            SytarelMain.oExcel.Application.Run("LsAgXLB" & ".SilentLogon", UserName, Password, Language, , True)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

End Class

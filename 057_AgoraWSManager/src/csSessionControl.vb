' Loads and saves the worker-thread limits and session timeout in the current user's registry,
' under a group subkey below Software. The constructor calls SettingsGet, so every new instance
' starts with the stored values or the constant defaults. Each stored value is range-checked, and
' a missing, non-numeric or out-of-range value is replaced by its default. SettingsSet clamps the
' fields to the same ranges, writes any correction back into the field, and saves them to the same
' subkey. Errors in either method are swallowed, so a fault leaves the fields as they were or at
' their defaults.
Imports Microsoft.Win32

Public Class csSessionControl
    Public Const LS_SESSION_WORKER_THREADS_DEFAULT_MAX As Integer = 100
    Public Const LS_SESSION_WORKER_THREADS_DEFAULT_BALANCE As Integer = 10
    ''' <summary>
    ''' The timeout is in minutes, so the default of 3600 is 60 hours.
    ''' </summary>
    Public Const LS_SESSION_TIMEOUT_MINUTES As Integer = 3600

    ''' <summary>
    ''' These are the group subkey below HKCU\Software and the three value names shared by
    ''' SettingsGet and SettingsSet.
    ''' </summary>
    Public Const LS_REG_SQS_GROUP As String = "Fenteno Query Services"
    Public Const LS_REG_SQS_THREAD_MAX As String = "ThreadMax"
    Public Const LS_REG_SQS_THREAD_MIN As String = "ThreadMin"
    Public Const LS_REG_SQS_SESSION_TIMEOUT As String = "SessionTimeOutMin"

    ''' <summary>
    ''' The field initializers only give the starting values, because the constructor then
    ''' overwrites them through SettingsGet.
    ''' </summary>
    Public WorkersLimitMax As Integer = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_MAX
    Public WorkersLimitBalance As Integer = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_BALANCE
    Public SessionTimeOutInMinutes As Integer = csSessionControl.LS_SESSION_TIMEOUT_MINUTES

    Public UserKilledSystemDatabaseReadDone As Boolean          'Global record of user killed database read status
    Public UserKilledSystemDatabaseTimeStamp As Date = Nothing       'Global record of the current database read system timestamp
    Public UserKilledLastCheckedTimeStamp As Date = Nothing          'Last recorded timestamp when a specific user was read from the database and compared to last time it was checked

    Public Sub New()
        SettingsGet()
    End Sub

    Public Sub SettingsGet()
        Try
            Dim oKey2 As RegistryKey = Nothing
            ' Software is opened writable so that CreateSubKey can add the group key on first run;
            ' if that throws, the key is opened read-only instead, which is enough for reading.
            Dim oKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
            Try
                oKey2 = oKey.CreateSubKey(csSessionControl.LS_REG_SQS_GROUP)
            Catch
                oKey2 = oKey.OpenSubKey(csSessionControl.LS_REG_SQS_GROUP)
            End Try

            Dim lsString As Object
            Try
                lsString = oKey2.GetValue(csSessionControl.LS_REG_SQS_THREAD_MAX)
                ' A missing value becomes 0, which fails the range test below and gives the
                ' default. For example, an absent ThreadMax gives 100, and Val of non-numeric text
                ' is also 0.
                If lsString Is Nothing Then lsString = 0
                If Val(lsString) < 1 Or Val(lsString) > 9999 Then lsString = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_MAX
                Me.WorkersLimitMax = Val(lsString)
            Catch
                Me.WorkersLimitMax = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_MAX
            End Try

            Try
                lsString = oKey2.GetValue(csSessionControl.LS_REG_SQS_THREAD_MIN)
                If lsString Is Nothing Then lsString = 0
                ' ThreadMin must lie between 1 and the WorkersLimitMax just read. For example,
                ' ThreadMax 5 and ThreadMin 8 fall back to the default 10.
                If Val(lsString) < 1 Or Val(lsString) > Me.WorkersLimitMax Then lsString = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_BALANCE
                Me.WorkersLimitBalance = Val(lsString)
            Catch
                Me.WorkersLimitBalance = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_BALANCE
            End Try
            ' This catches the default balance being larger than a small max. In the example
            ' above, 10 > 5, so the balance becomes 1.
            If Me.WorkersLimitBalance > Me.WorkersLimitMax Then Me.WorkersLimitBalance = 1

            Try
                lsString = oKey2.GetValue(csSessionControl.LS_REG_SQS_SESSION_TIMEOUT)
                If lsString Is Nothing Then lsString = 0
                ' The accepted timeout range is 1 to 999999999 minutes; anything else gives 3600.
                If Val(lsString) < 1 Or Val(lsString) > 999999999 Then lsString = csSessionControl.LS_SESSION_TIMEOUT_MINUTES
                Me.SessionTimeOutInMinutes = Val(lsString)
            Catch
                Me.SessionTimeOutInMinutes = csSessionControl.LS_SESSION_TIMEOUT_MINUTES
            End Try
            ' OpenSubKey returns Nothing when the group key is absent. Each GetValue above then
            ' throws into its own Catch, and the default applies.
            If oKey2 IsNot Nothing Then oKey2.Close()
            oKey.Close()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the three fields to the registry, first clamping each to the range SettingsGet
    ''' accepts so a later read returns the same numbers.
    ''' </summary>
    Public Sub SettingsSet()
        Try
            Dim oKey2 As RegistryKey = Nothing
            Dim oKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software", True)
            Try
                oKey2 = oKey.CreateSubKey(csSessionControl.LS_REG_SQS_GROUP)
            Catch
                oKey2 = oKey.OpenSubKey(csSessionControl.LS_REG_SQS_GROUP)
            End Try

            ' i is typed Object, so the comparisons are late-bound and SetValue receives a boxed
            ' Integer, which the registry stores as a DWORD.
            Dim i As Object
            Try
                i = Me.WorkersLimitMax
                If i < 1 Or i > 9999 Then
                    i = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_MAX
                    Me.WorkersLimitMax = i
                End If
                oKey2.SetValue(csSessionControl.LS_REG_SQS_THREAD_MAX, i)
            Catch
            End Try

            Try
                i = Me.WorkersLimitBalance
                ' The balance is checked against 1..9999 and then against WorkersLimitMax. Only
                ' when it exceeds the max is the value 1 both written and stored back in the
                ' field.
                If Val(i) < 1 Or Val(i) > 9999 Then i = csSessionControl.LS_SESSION_WORKER_THREADS_DEFAULT_BALANCE
                If i > Me.WorkersLimitMax Then
                    i = 1
                    Me.WorkersLimitBalance = i
                End If
                oKey2.SetValue(csSessionControl.LS_REG_SQS_THREAD_MIN, i)
            Catch
            End Try

            Try
                i = Me.SessionTimeOutInMinutes
                If i < 1 Or i > 999999999 Then
                    i = csSessionControl.LS_SESSION_TIMEOUT_MINUTES
                    Me.SessionTimeOutInMinutes = i
                End If
                ' Each write has its own Try, so one failing SetValue does not stop the others.
                oKey2.SetValue(csSessionControl.LS_REG_SQS_SESSION_TIMEOUT, i)
            Catch
            End Try
            If oKey2 IsNot Nothing Then oKey2.Close()
            oKey.Close()

        Catch ex As Exception
        End Try
    End Sub

End Class

' Runs a SQL statement through the engine for a caller that holds only a semicolon-separated
' connection string. QueryDataSet reads the credentials from the string, starts a session on a
' fresh root object, logs on, runs the query and then shuts the session down. QueryDataTable
' reduces that result to its first table.
Imports Agora.Engine
Imports System.Windows.Forms

Public Class csBean
    Public Function QueryDataTable(ByVal ConnectionString As String, ByVal SqlStatement As String) As System.Data.DataTable
        Dim WorkDataSet As System.Data.DataSet
        WorkDataSet = QueryDataSet(ConnectionString, SqlStatement)
        ' Nothing where QueryDataSet returned no data set (no user name, logon refused) or one
        ' without a table (the query failed).
        If WorkDataSet Is Nothing OrElse WorkDataSet.Tables.Count = 0 Then Return Nothing
        Return WorkDataSet.Tables(0)
    End Function
    Public Function QueryDataSet(ByVal ConnectionString As String, ByVal SqlStatement As String) As System.Data.DataSet

        Dim LocalUser As String = ""
        Dim LocalPassword As String = ""
        Dim LocalLanguage As String = ""
        ' Keys are matched case-insensitively after trimming, and the value is everything after
        ' the first "=", trimmed. So " UserName=bob " gives "bob", but "UserName = bob" matches no
        ' key because of the space before "=". Unrecognised parts are ignored, and a later
        ' duplicate key overwrites an earlier one.
        Dim im As String() = Split(ConnectionString, ";")
        Dim m As Integer
        Dim DS As System.Data.DataSet = Nothing
        Dim FeedBackProcedure As String = LocalUser
        Dim CredentialsProcedure As String = ""
        Dim SessionID As String = ""
        Dim Server As String = ""
        Dim WorkAgora As New csAgora
        Try
            For m = 0 To im.Length - 1
                Select Case True
                    Case Trim(im(m).ToUpper) Like "URL=*"
                        Server = Trim(Mid(im(m), InStr(im(m), "=") + 1))
                    Case Trim(im(m).ToUpper) Like "USERNAME=*"
                        LocalUser = Trim(Mid(im(m), InStr(im(m), "=") + 1))
                    Case Trim(im(m).ToUpper) Like "PASSWORD=*"
                        LocalPassword = Trim(Mid(im(m), InStr(im(m), "=") + 1))
                    Case Trim(im(m).ToUpper) Like "LANGUAGE=*"
                        LocalLanguage = Trim(Mid(im(m), InStr(im(m), "=") + 1))
                End Select
            Next
        Catch ex As Exception
        End Try
        Dim FeedBack As csDtoQueryFeedBackList
        Try
            ' Without a user name no session is started and Nothing is returned.
            If LocalUser.Trim = "" Then Return DS
            FeedBackProcedure = "QueryDataSetWithConnection"
            WorkAgora.System.SessionStart(csEngineConstants.LS_APPLICATION.IS_FENTENO_QUERY_SERVICES, SessionID, Server, FeedBackProcedure)
        Catch
        End Try
        Try
            ' Only a logon result of 0 runs the query; any other value returns Nothing. Exceptions
            ' in this block are swallowed, so a failure returns whatever DS holds at that point.
            Select Case WorkAgora.Users.Logon(LocalUser, LocalPassword, 0, 0, SessionID, "")
                Case 0
                    WorkAgora.Fenteno.System.Start(SessionID)
                    FeedBack = WorkAgora.LocalClient.DTO.Query.ExecuteSqlDotNetDataSet(SqlStatement, DS)
                    WorkAgora.System.SessionShutdown("")
                Case Else
                    Return DS
            End Select
        Catch
        Finally
        End Try
        Return DS
    End Function
End Class

' Reads and writes client-side stored values by group and code through the local engine. In web
' service mode neither method touches any store: ValueGet returns Nothing and ValueSet returns
' False.
Imports Agora.Engine

Public Class csStoreClient
    Private _Agora As csAgora 'Core Class of Agora system

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

    ''' <summary>
    ''' Group and Code are trimmed before checking, and Trim turns Nothing into an empty string, so
    ''' Nothing, "" and "  " are all rejected with Nothing. When Find returns True the caller gets
    ''' DefaultValue; otherwise it gets the text Find wrote into Result.
    ''' </summary>
    Public Function ValueGet(ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String) As String
        Dim Result As String = ""
        Try
            If Trim(Group) = "" Or Trim(Code) = "" Then
                _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, "Group or Code is blank!")
                Return Nothing
            End If
            If _Agora.System.WebServiceMode Then
            Else
                If _Agora.LocalClient.Engine.Client.Find(Group, Code, Result) Then Return DefaultValue
                Return Result
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

    Public Function ValueSet(ByVal Group As String, ByVal Code As String, ByVal Value As String) As Boolean
        ' The blank check sits outside the Try, so it runs before any engine access; both Trim
        ' calls run because Or does not short-circuit.
        If Trim(Group) = "" Or Trim(Code) = "" Then
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, "Group of Code is blank!")
            Return False
        End If
        Try
            If _Agora.System.WebServiceMode Then
            Else
                _Agora.LocalClient.Engine.Client.SetData(Group, Code, Value)
                Return True
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return False
    End Function

End Class

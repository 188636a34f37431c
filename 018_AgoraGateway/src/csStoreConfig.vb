''' <summary>
''' Reads configuration values keyed by group, category and code from the local engine's config
''' store, passing DefaultValue through and defaulting RemoveComments to True. A blank key part, web
''' service mode or any exception reported through ShowError all give Nothing.
''' </summary>
Public Class csStoreConfig
    Private _Agora As csAgora 'Core Class of Agora system

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

    Public Function ValueGet(ByVal Group As String, ByVal Category As String, ByVal Code As String, ByVal DefaultValue As String, Optional ByVal RemoveComments As Boolean = True) As String
        Try
            If Trim(Group) = "" Or Trim(Category) = "" Or Trim(Code) = "" Then
                _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, "Group,Category or Code is blank!")
                Return Nothing
            End If
            If _Agora.System.WebServiceMode Then
            Else
                Return _Agora.LocalClient.DTO.Store.Config.ValueGet(Group, Category, Code, DefaultValue, RemoveComments)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try

        Return Nothing
    End Function


End Class

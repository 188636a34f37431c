''' <summary>
''' Forwards category listing and SQL updates to the engine's category calls through the shared root
''' object, which Initialize must store before either function is used. In web-service mode both
''' functions return Nothing or False without calling anything. Otherwise they return the engine's
''' result. Any exception is reported through Debug.ShowError with the type and method name, and the
''' function then returns Nothing or False.
''' </summary>
Public Class csFentenoCategory
    Private _Agora As csAgora
    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub
    Public Function ListGet(Optional ByVal ProductCode As String = "", Optional ByVal DevelopmentMode As Boolean = False) As Agora.Engine.csDtoCategoryList
        Try
            If _Agora.System.WebServiceMode Then
                Return Nothing
            Else
                Return _Agora.LocalClient.DTO.Category.ListGet(ProductCode, DevelopmentMode)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError([GetType]().FullName & "." & Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try
    End Function
    Public Function UpdateSQL(ByRef Item As Agora.Engine.csDtoCategoryFentenoItem) As Boolean
        Try
            If _Agora.System.WebServiceMode Then
                Return False
            Else
                Return _Agora.LocalClient.DTO.Category.UpdateSQL(Item)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError([GetType]().FullName & "." & Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try
    End Function
End Class

' Opens the hierarchy picker as a modal dialog for one lookup and reports whether the user
' confirmed a value. On success, the chosen filter code is copied back into the first lookup
' value.
Imports Agora.Common
Imports Agora.Engine

Public Class HierarchyLookup
      Private _Win As HierarchyLookupForm
      Private _Agora As Gateway.csAgora
      Public Sub New(ByRef Agora As Gateway.csAgora)
            _Agora = Agora
      End Sub
      Public Function Show(ByRef Query As csDtoQueryItem, ByRef Lookup As csDtoLookup) As Boolean
            Try
                  _Win = New HierarchyLookupForm
                  _Win.Lookup = Lookup
                  _Win._Agora = _Agora
                  _Win.Query = Query
                  _Win.FilterValue = Trim(Lookup.Value(0))
                  _Win.ShowDialog()
                  If _Win.Cancelled = True Then
                        Return False
                  End If
                  Lookup.Value(0) = _Win.FilterValue
                  Return True
            Catch ex As Exception
                  ' Errors go through the gateway's debug channel. The function then falls through
                  ' to its default return of False, so a caller treats a failure like a cancel.
                  _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name(), ex.Message)
            Finally
                  If _Win IsNot Nothing Then
                        _Win.Dispose()
                        _Win = Nothing
                  End If
            End Try
      End Function

End Class

' The members of the Alrivik proxy that the admin tool calls and the other pieces name but do not
' hold: the service's build version, its reset, the local-URL check of the Url property and the
' completion of QueryFieldDetailsGetAsync.
Namespace Agora.Alrivik

Partial Public Class Alrivik

    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/VersionBuild", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function VersionBuild() As String
        ' The zero-length array sends no arguments, and Invoke finds this call's SOAP settings
        ' through the method named by the string, so renaming VersionBuild alone breaks the call.
        Dim results() As Object = Me.Invoke("VersionBuild", New Object(-1) {})
        Return CType(results(0),String)
    End Function

    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/Reset", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub Reset(ByVal Password As String)
        ' Invoke's result array is ignored because Reset returns nothing, but a fault from the
        ' service is still thrown here.
        Me.Invoke("Reset", New Object() {Password})
    End Sub

    Private Sub OnQueryFieldDetailsGetOperationCompleted(ByVal arg As Object)
        ' With no QueryFieldDetailsGetCompleted handler attached, the result and any error are
        ' dropped without notice.
        If (Not (Me.QueryFieldDetailsGetCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent QueryFieldDetailsGetCompleted(Me, New QueryFieldDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub

    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        If ((url Is Nothing) OrElse (url Is String.Empty)) Then
            Return False
        End If
        ' A relative or malformed URL makes the Uri constructor throw rather than return False.
        Dim wsUri As System.Uri = New System.Uri(url)
        Return (wsUri.Port >= 1024) AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)
    End Function

End Class

End Namespace

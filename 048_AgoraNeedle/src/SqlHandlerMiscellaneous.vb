Option Strict On

''' <summary>
''' Text kept in binary (blob) columns, as UTF-8 bytes.
''' </summary>
Public Class SqlHandlerMiscellaneous

    ''' <summary>
    ''' A null column gives ""; a column the driver already hands back as text is returned as it is.
    ''' </summary>
    Public Function ReadBlobToString(ByVal Blob As Object) As String
        If Blob Is Nothing OrElse IsDBNull(Blob) Then Return ""
        If TypeOf Blob Is Byte() Then Return Text.Encoding.UTF8.GetString(DirectCast(Blob, Byte()))
        Return Blob.ToString
    End Function

    Public Sub WriteStringToBlob(ByVal Value As String, ByRef Blob As Object)
        Blob = Text.Encoding.UTF8.GetBytes(If(Value, ""))
    End Sub

End Class

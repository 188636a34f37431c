Option Strict On

Public Class Interop

    Public Sub ReleaseInteropObject(ByVal o As Object)

        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Catch ex As Exception

            ' Cannot release a NULL object or something else non-Interop

        End Try

    End Sub

End Class

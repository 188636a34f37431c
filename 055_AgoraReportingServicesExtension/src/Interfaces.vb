' Adds Run to the data reader interface, so a command can execute its text before reading.
Option Strict On
Option Explicit On

Imports Microsoft.ReportingServices

Public Class Interfaces

    Public Interface IFentenoDataReader
        Inherits DataProcessing.IDataReader

        Sub Run(ByVal SQL As String)

    End Interface

End Class

''' <summary>
''' Records two independent flags: whether getting Excel was attempted and whether it succeeded.
''' Either can be set without regard to the other. ToString renders a heading between two rows of
''' equals signs, then one CRLF-separated line per flag, with no trailing line break. The first flag
''' is shown under the label IsStartAttempted, not under its property name.
''' </summary>
Public Class ExcelStatus

    Private _IsExcelGetAttempted As Boolean
    Private _IsExcelGetSucceeded As Boolean

    Public Property IsExcelGetAttempted() As Boolean
        Get
            Return _IsExcelGetAttempted
        End Get
        Set(ByVal Value As Boolean)
            _IsExcelGetAttempted = Value
        End Set
    End Property

    Public Property IsExcelGetSucceeded() As Boolean
        Get
            Return _IsExcelGetSucceeded
        End Get
        Set(ByVal Value As Boolean)
            _IsExcelGetSucceeded = Value
        End Set
    End Property

    Public Overrides Function ToString() As String

        Dim sb As New System.Text.StringBuilder

        sb.Append("============")
        sb.Append(Chr(13) & Chr(10))
        sb.Append("Excel Status")
        sb.Append(Chr(13) & Chr(10))
        sb.Append("============")
        sb.Append(Chr(13) & Chr(10))
        sb.Append("IsStartAttempted : ")
        sb.Append(Me._IsExcelGetAttempted.ToString)
        sb.Append(Chr(13) & Chr(10))
        sb.Append("IsExcelGetSucceeded : ")
        sb.Append(Me._IsExcelGetSucceeded.ToString)

        Return sb.ToString

    End Function

End Class

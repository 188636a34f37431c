' Declarations of the GOLD parser engine that AlriVikqlParser and SyntaxNode drive, as far as
' their calls need them to compile. The parser itself (grammar tables and LALR run) is written
' in the next step (issue 4); until then Grammar refuses to load.
Namespace Gold

    Public Enum ParseMessageEnum
        Empty = 0
        TokenRead = 1
        Reduction = 2
        Accept = 3
        NotLoadedError = 4
        LexicalError = 5
        SyntaxError = 6
        CommentError = 7
        InternalError = 8
    End Enum

    Public Class Symbol
        Public Name As String = ""
    End Class

    Public Class Rule
        Public Name As String = ""
        Public Definition As String = ""
    End Class

    Partial Public Class Grammar
        Public Sub New(ByVal reader As System.IO.BinaryReader)
            Throw New NotImplementedException("The GOLD grammar reader is part of the next step (issue 4).")
        End Sub
    End Class

    Partial Public Class Parser
        Public TokenSyntaxnode As Object
        Public TokenSymbol As Symbol
        Public TokenText As String = ""
        Public TokenString As String = ""
        Public TokenLineNumber As Integer
        Public TokenLinePosition As Integer
        Public ReductionRule As Rule
        Public ReductionCount As Integer

        Public Sub New(ByVal source As String, ByVal grammar As Grammar)
            Throw New NotImplementedException("The GOLD parser is part of the next step (issue 4).")
        End Sub

        Public Function Parse() As ParseMessageEnum
            Throw New NotImplementedException("The GOLD parser is part of the next step (issue 4).")
        End Function

        Public Function GetExpectedTokens() As System.Collections.Generic.List(Of Symbol)
            Throw New NotImplementedException("The GOLD parser is part of the next step (issue 4).")
        End Function

        Public Function GetReductionSyntaxNode(ByVal index As Integer) As Object
            Throw New NotImplementedException("The GOLD parser is part of the next step (issue 4).")
        End Function
    End Class

End Namespace

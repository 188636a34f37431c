''' <summary>
''' Holds the csAgora reference passed to Initialize and nothing else.
''' </summary>
Public Class csSystemLicense

    Private _Agora As csAgora

    Friend Sub Initialize(ByRef pAgora As csAgora)
        Me._Agora = pAgora
    End Sub

End Class

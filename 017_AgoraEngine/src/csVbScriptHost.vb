''' <summary>
''' Host of the VBScript formulas of a product: holds the engine and query-engine models that the
''' scripts see. The script run itself is not written yet.
''' </summary>
Partial Public Class csVbScriptHost
    Friend Engine As csEnginePublic
    Friend Alchemy As csAlchemyPublic

    Public Sub ObjectEngineSet(ByVal pEngine As csEnginePublic)
        Engine = pEngine
    End Sub

    Public Sub ObjectAlchemySet(ByVal pAlchemy As csAlchemyPublic)
        Alchemy = pAlchemy
    End Sub
End Class

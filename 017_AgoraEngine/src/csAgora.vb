''' <summary>
''' The root object a program creates to use the engine: the engine itself, the query engine and
''' the data sections, wired to one another.
''' </summary>
Public Class csAgora
    Public Engine As csEnginePublic
    Public Alchemy As csAlchemyPublic
    Public DTO As csDtoPublic

    Public Sub New()
        MyBase.New()
        Engine = New csEnginePublic()
        Alchemy = New csAlchemyPublic()
        DTO = New csDtoPublic()
        Alchemy.Initialize(Engine)
        DTO.Initialize(Engine, Alchemy)
    End Sub
End Class

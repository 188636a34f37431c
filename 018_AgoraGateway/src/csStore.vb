''' <summary>
''' Holds the three settings stores. Initialize only keeps the core reference and does not set
''' Client, Server or Config.
''' </summary>
Public Class csStore
    Private _Agora As csAgora 'Core Class of Agora system

    'Stores for system settings 
    Public Client As csStoreClient
    Public Server As csStoreServer
    Public Config As csStoreConfig


    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

End Class

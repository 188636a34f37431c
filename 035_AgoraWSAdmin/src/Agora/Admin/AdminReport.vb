' The session report as Admin.asmx sends it (057 csDtoAdminReportList): versions, sessions,
' workers and products. The worker status travels as its enum name.
Namespace Agora.Admin

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>
    Partial Public Class csDtoAdminReportList
        Public VersionBuild As String
        Public VersionFentenoBase As String
        Public StartedAt As Date
        Public Sessions As csDtoAdminReportSessions
        Public Worker As csDtoAdminReportWorkerList
        Public Products As csDtoAdminReportProductList
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>
    Partial Public Class csDtoAdminReportWorkerList
        ''' <summary>
        ''' Count is its own field, so nothing in this class keeps it equal to the length of Item,
        ''' and Item stays Nothing when the reply holds no worker elements.
        ''' </summary>
        Public Count As Integer
        Public LimitMax As Integer
        Public LimitBalance As Integer
        Public Item() As csDtoAdminReportWorkerItem
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>
    Partial Public Class csDtoAdminReportWorkerItem
        Public ID As Integer
        Public BlobDir As String
        ''' <summary>
        ''' Status is a plain String beside the typed StartStatus, so it takes any text, and a
        ''' status name added on the service side needs no change here.
        ''' </summary>
        Public Status As String
        Public StartStatus As LS_START
        Public ConnectionFailure As Boolean
        Public QueryPagingActive As Boolean
    End Class

End Namespace

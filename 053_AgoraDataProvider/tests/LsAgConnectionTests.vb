Imports NUnit.Framework
Imports Agora.DataProvider

<TestFixture>
Public Class LsAgConnectionTests

    <Test>
    Public Sub OpenWithoutAReachableServiceFailsAfterItsRetriesAndStaysClosed()
        ' Port 9 on the loopback answers no SOAP: every pooled session start fails.
        Dim cn As New LsAgConnection("URL=http://127.0.0.1:9/Agora.WS/Alrivik.asmx;USERNAME=system;PASSWORD=x;LANGUAGE=ENGLISH")
        Assert.Throws(Of InvalidOperationException)(Sub() cn.Open())
        Assert.AreEqual(ConnectionState.Closed, cn.State)
    End Sub

End Class

Imports System.IO
Imports System.Threading
Imports NUnit.Framework

<TestFixture>
Public Class SentryTests

    <Test>
    Public Sub AWatchedFileRaisesItsEventsWithItsKey()
        ' A random folder name under the temp path keeps runs from sharing files, and the Finally
        ' block deletes the folder with everything in it even when an assertion fails.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Try
            Dim created As New ManualResetEvent(False)
            Dim changed As New ManualResetEvent(False)
            ' The handler adds each FileCreated key here, so keys(0) is the key of the first
            ' created file the watcher reported.
            Dim keys As New List(Of Object)
            Dim s As New prilelio.Sentry()
            AddHandler s.FileCreated, Sub(name, key)
                                          keys.Add(key)
                                          created.Set()
                                      End Sub
            AddHandler s.FileChanged, Sub(name, key) changed.Set()
            s.Path = folder
            ' The watch is registered as "Book1.XLS", but the test writes "book1.xls", so the
            ' events are expected despite the different letter case. keys(0) can only be 42 if
            ' other.txt, which is written first, adds no key ahead of it.
            s.AddFileWatch("Book1.XLS", 42)
            File.WriteAllText(Path.Combine(folder, "other.txt"), "x")
            File.WriteAllText(Path.Combine(folder, "book1.xls"), "x")
            ' WaitOne(10000) waits at most ten seconds and returns False on timeout, which fails
            ' the test.
            Assert.IsTrue(created.WaitOne(10000), "no FileCreated event")
            File.AppendAllText(Path.Combine(folder, "book1.xls"), "y")
            Assert.IsTrue(changed.WaitOne(10000), "no FileChanged event")
            Assert.AreEqual(42, keys(0))
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Test>
    Public Sub APathSetAgainRaisesEachEventOnce()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Try
            Dim created As Integer = 0
            Dim s As New prilelio.Sentry()
            ' Interlocked.Increment is used because the handler can run on the watcher's thread
            ' while the test thread reads the count.
            AddHandler s.FileCreated, Sub(name, key) Interlocked.Increment(created)
            s.Path = folder
            ' Setting the same Path twice must not leave two subscriptions, or one write would be
            ' counted twice.
            s.Path = folder
            s.AddFileWatch("a.txt", 1)
            File.WriteAllText(Path.Combine(folder, "a.txt"), "x")
            ' The three-second pause gives a duplicate event time to arrive before the count is
            ' checked.
            Thread.Sleep(3000)
            Assert.AreEqual(1, created)
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class

Imports System.Runtime.InteropServices

''' <summary>
''' An X display of a program's own (Xvfb) for a run in a process of its own: the windows that come up
''' there unasked (the engine's message boxes, which the program shows on Mono) are asked to close,
''' as a window manager's close button does (WM_DELETE_WINDOW), and their titles recorded.
''' </summary>
Public Class OwnDisplay
    Implements IDisposable

    <StructLayout(LayoutKind.Sequential)>
    Private Structure XClientMessageEvent
        Public type As Integer
        Public serial As IntPtr
        Public send_event As Integer
        Public display As IntPtr
        Public window As IntPtr
        Public message_type As IntPtr
        Public format As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=17)> Public data() As IntPtr
    End Structure

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal Name As String) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal Display As IntPtr) As Integer
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal Display As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal Name As String, ByVal OnlyIfExists As Boolean) As IntPtr
    Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal W As IntPtr, ByRef Root As IntPtr, ByRef Parent As IntPtr, ByRef Children As IntPtr, ByRef Count As Integer) As Integer
    Private Declare Function XFetchName Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal W As IntPtr, ByRef Name As IntPtr) As Integer
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal Display As IntPtr, ByVal W As IntPtr, ByVal Propagate As Boolean, ByVal Mask As IntPtr, ByRef E As XClientMessageEvent) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal Display As IntPtr) As Integer
    Private Declare Function XFree Lib "libX11.so.6" (ByVal Data As IntPtr) As Integer

    Private ReadOnly _Server As Process
    Public ReadOnly Name As String
    Public ReadOnly Closed As New List(Of String)

    Public Sub New()
        Dim Start As New ProcessStartInfo("Xvfb", "-displayfd 1 -screen 0 1024x768x24") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        _Server = Process.Start(Start)
        Name = ":" & _Server.StandardOutput.ReadLine().Trim()
    End Sub

    ''' <summary>Asks every titled top-level window of the display but Mono's own hidden one to close.</summary>
    Public Sub CloseWindows()
        Dim Display = XOpenDisplay(Name)
        If Display = IntPtr.Zero Then Return
        Try
            Dim Root, Parent, Children As IntPtr, Count As Integer
            If XQueryTree(Display, XDefaultRootWindow(Display), Root, Parent, Children, Count) = 0 Then Return
            Dim Windows(Count - 1) As IntPtr
            If Count > 0 Then Marshal.Copy(Children, Windows, 0, Count)
            If Children <> IntPtr.Zero Then XFree(Children)
            For Each W In Windows
                Dim Title As IntPtr
                If XFetchName(Display, W, Title) = 0 OrElse Title = IntPtr.Zero Then Continue For
                Dim Text = Marshal.PtrToStringAnsi(Title)
                XFree(Title)
                If Text = "mono" Then Continue For
                Dim E As New XClientMessageEvent With {.type = 33, .window = W, .format = 32, .data = New IntPtr(16) {}}
                E.message_type = XInternAtom(Display, "WM_PROTOCOLS", False)
                E.data(0) = XInternAtom(Display, "WM_DELETE_WINDOW", False)
                XSendEvent(Display, W, False, IntPtr.Zero, E)
                Closed.Add(Text)
            Next
            XFlush(Display)
        Finally
            XCloseDisplay(Display)
        End Try
    End Sub

    ''' <summary>
    ''' Waits for Run to end, closing the windows that come up on this display meanwhile; past
    ''' Seconds it is killed and the test fails with What and the windows closed.
    ''' </summary>
    Public Sub WaitForExit(ByVal Run As Process, ByVal Seconds As Integer, ByVal What As String)
        Dim Deadline = Now.AddSeconds(Seconds)
        Do Until Run.WaitForExit(300)
            If Now > Deadline Then
                Run.Kill()
                Assert.Fail(What & ": " & String.Join(" / ", Closed))
            End If
            CloseWindows()
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Server.HasExited Then _Server.Kill()
        _Server.WaitForExit(5000)
        _Server.Dispose()
    End Sub
End Class

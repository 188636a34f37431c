' Wraps user32 calls to find a top-level window by title prefix and bring it forward, and to
' suspend and restore repainting of a control. The title search walks the z-order from the topmost
' window using GW_HWNDNEXT. WindowLock and WindowUnlock share _EventMasks, one record per control
' handle with a lock count, so nested locks are matched: only the first lock stops redraw and
' saves the event mask, and only the unlock that brings the count to zero restores both. Every
' WindowLock needs a WindowUnlock on the same control.
Imports System.Runtime.InteropServices
Imports System.Text
Public NotInheritable Class WindowManagement
#Region " Window manipulation "
#Region " Constants and Externs "

''' <summary>
''' Sequential layout mirrors the native WINDOWPLACEMENT; by Win32 convention Length must hold the
''' structure size before GetWindowPlacement is called.
''' </summary>
<StructLayout(LayoutKind.Sequential)> Public Structure WINDOWPLACEMENT
    Public Length As Integer
    Public flags As Integer
    Public showCmd As Integer
    Public ptMinPosition As Point
    Public ptMaxPosition As Point
    Public rcNormalPosition As ManagedRectangle
End Structure

<StructLayout(LayoutKind.Sequential)> Public Structure ManagedRectangle
    ' This struct holds a C style rectangle.  A rectangle is stored as
    ' its origin (Left, Top) and then a corner (Right, Bottom).  
    ' Thus +ve coords go down _and_ to the right on the screen:
    ' 
    '  - +ve X
    '  |
    '  +ve Y
    ' i.e.
    '  (0, 0)  - - - - - - - +ve X
    '    |
    ' +ve Y
    ' as usual, supported by some readonly properties
    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
    ' Readonly properties
    Public ReadOnly Property Width() As Integer
        Get
            ' Derived from the corners: Left 10 and Right 110 give Width 100.
            Return Me.Right - Me.Left
        End Get
    End Property

    Public ReadOnly Property Height() As Integer
        Get
            Return Me.Bottom - Me.Top
        End Get
    End Property

    Public ReadOnly Property Size() As Size
        Get
            Return New Size(Me.Width, Me.Height)
        End Get
    End Property
End Structure

''' <summary>
''' Win32 window commands; SW_MAXIMIZE and SW_SHOWMAXIMIZED share the value 3.
''' </summary>
Public Const GW_HWNDNEXT As Integer = 2
Public Const SW_HIDE As Integer = 0
Public Const SW_MAXIMIZE As Integer = 3
Public Const SW_MINIMIZE As Integer = 6
Public Const SW_RESTORE As Integer = 9
Public Const SW_SHOW As Integer = 5
Public Const SW_SHOWMAXIMIZED As Integer = 3
Public Const SW_SHOWMINIMIZED As Integer = 2
Public Const SW_SHOWMINNOACTIVE As Integer = 7
Public Const SW_SHOWNA As Integer = 8
Public Const SW_SHOWNOACTIVATE As Integer = 4
Public Const SW_SHOWNORMAL As Integer = 1
Public Const HWND_TOPMOST As Integer = -1
Public Const SWP_NOACTIVATE As Integer = &H10


Public Declare Unicode Function ShowWindow Lib "user32.dll" Alias _
        "ShowWindow" ( _
        ByVal Handle As System.IntPtr, _
        ByVal nCmdShow As Integer) _
As Boolean

Public Declare Unicode Function GetWindowPlacement Lib "user32.dll" Alias _
    "GetWindowPlacement" ( _
    ByVal Handle As System.IntPtr, _
    ByRef lpwndpl As WindowManagement.WINDOWPLACEMENT) _
As Boolean


<DllImport("User32.dll")> _
Public Shared Function SetWindowPos( _
    ByVal Handle As IntPtr, _
    ByVal hWndInsertAfter As Integer, _
    ByVal x As Integer, _
    ByVal y As Integer, _
    ByVal cx As Integer, _
    ByVal cy As Integer, _
    ByVal wFlags As Integer) _
As Integer
End Function

Public Declare Unicode Function GetTopWindow Lib _
    "user32.dll" ( _
    ByVal Handle As Integer) _
As Integer

''' <summary>
''' MaxCount includes the terminating null, so a count of 255 returns at most 254 characters.
''' </summary>
Public Declare Unicode Function GetWindowText Lib "user32.dll" Alias _
    "GetWindowText" ( _
    ByVal Handle As System.IntPtr, _
    ByVal lpString As StringBuilder, ByVal MaxCount As Integer) _
As Integer


Public Declare Unicode Function GetWindow Lib "user32.dll" ( _
    ByVal Handle As System.IntPtr, _
    ByVal wCmd As Integer) _
As Integer

<DllImport("user32", CharSet:=CharSet.Auto)> _
Public Shared Function SendMessage( _
    ByVal hWnd As IntPtr, _
    ByVal msg As Integer, _
    ByVal wParam As Integer, _
    ByVal lParam As IntPtr) As IntPtr
End Function


Public Declare Unicode Function SetForegroundWindow Lib "user32.dll" ( _
    ByVal Handle As IntPtr) As Boolean


''' <summary>
''' WM_SETREDRAW with wParam 0 stops repainting and 1 resumes it; the event-mask messages are rich
''' edit messages offset from WM_USER.
''' </summary>
Const WM_SETREDRAW As Integer = &HB
Const WM_USER As Integer = &H400
Const EM_GETEVENTMASK As Integer = WM_USER + 59
Const EM_SETEVENTMASK As Integer = WM_USER + 69


#End Region

    ''' <summary>
    ''' Returns True with Handle set to the first window, in z-order, whose title starts with
    ''' WindowTitle; only the first Len characters are compared, so "Needle" matches "Needle -
    ''' Report", and an empty title matches the first window. On False, Handle is 0.
    ''' </summary>
    Public Function GetWindowHandle(ByVal WindowTitle As String, ByRef Handle As Integer) As Boolean
        Dim Buffer As New StringBuilder(256)
        Dim Len As Integer = WindowTitle.Length
        Dim Framehandle As System.IntPtr
        Dim WindowText As New StringBuilder

        ' With a zero parent, GetTopWindow returns the topmost top-level window, where the walk
        ' starts. Off Windows user32 has no window list to walk, and no window is found.
        Try
            Handle = GetTopWindow(0&)
        Catch ex As Exception When TypeOf ex Is EntryPointNotFoundException OrElse TypeOf ex Is DllNotFoundException
            Handle = 0
        End Try

        While Handle <> 0
            Framehandle = New System.IntPtr(Handle)
            GetWindowText(Framehandle, Buffer, 255)
            If Left(Buffer.ToString, Len) = WindowTitle Then
                Return True
            End If
            ' Moves to the next window below in z-order; 0 after the last one ends the loop.
            Handle = GetWindow(Framehandle, GW_HWNDNEXT)
        End While
        Return False
    End Function

    ''' <summary>
    ''' Returns True when a matching window is found, whatever the native call reports; the IntPtr
    ''' argument selects the user32 overload.
    ''' </summary>
    Public Function SetForegroundWindow(ByVal WindowTitle As String) As Boolean
        Dim Handle As Integer

        If GetWindowHandle(WindowTitle, Handle) Then
            Dim Framehandle As New System.IntPtr(Handle)
            SetForegroundWindow(Framehandle)
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Lock record for one control handle: the event mask saved at the first lock and the current
    ''' nesting depth.
    ''' </summary>
    Private Class EventMaskDetail
        Public Handle As IntPtr
        Public EventMask As IntPtr = IntPtr.Zero
        Public LockCount As Integer
    End Class
    Private _EventMasks As New ArrayList

    ''' <summary>
    ''' Accessing c.Handle creates the control's window if it does not exist yet.
    ''' </summary>
    Public Sub WindowLock(ByVal c As System.Windows.Forms.Control)
        Try
            Dim Index As Integer
            Dim EventMaskDetail As New EventMaskDetail

            Index = FindEventMaskDetailIndex(c.Handle)

            ' Nested lock: only the count rises, no messages are sent.
            If Index <> -1 Then
                EventMaskDetail = _EventMasks(Index)
                EventMaskDetail.LockCount += 1
                Exit Sub
            End If

            ' Redraw is turned off before the mask is read; the saved mask is what WindowUnlock
            ' restores.
            SendMessage(c.Handle, WM_SETREDRAW, 0, IntPtr.Zero)

            EventMaskDetail.EventMask = SendMessage(c.Handle, EM_GETEVENTMASK, 0, IntPtr.Zero)

            EventMaskDetail.LockCount = 1
            EventMaskDetail.Handle = c.Handle

            _EventMasks.Add(EventMaskDetail)

        Catch ex As Exception
            ' Errors are logged, not rethrown; if one occurs before Add, no record exists and the
            ' matching unlock returns False.
            NeedleMain.Debug.Diagnostic(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when this call released the last lock: after two locks, the first unlock
    ''' leaves count 1 and returns False, the second restores and returns True.
    ''' </summary>
    Public Function WindowUnlock(ByVal c As System.Windows.Forms.Control) As Boolean
        Try
            Dim Index As Integer
            Dim EventMaskDetail As EventMaskDetail

            Index = FindEventMaskDetailIndex(c.Handle)

            If Index = -1 Then
                NeedleMain.Debug.Diagnostic(NeedleMain.String.DebugMessageBuild("Can't find handle", c.Handle.ToString))
                Return False
            End If

            EventMaskDetail = _EventMasks(Index)
            EventMaskDetail.LockCount -= 1

            ' The mask is restored before redraw is re-enabled, then Refresh, Invalidate and
            ' Update repaint content changed while drawing was off.
            If EventMaskDetail.LockCount = 0 Then
                SendMessage(c.Handle, EM_SETEVENTMASK, 0, EventMaskDetail.EventMask)
                SendMessage(c.Handle, WM_SETREDRAW, 1, IntPtr.Zero)
                _EventMasks.RemoveAt(Index)
                c.Refresh()
                c.Invalidate()
                c.Update()
                Return True
            End If
            Return False
        Catch ex As Exception
            NeedleMain.Debug.Diagnostic(c.Name, c.GetType.Name, ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Linear search by handle value; -1 when the handle holds no lock.
    ''' </summary>
    Private Function FindEventMaskDetailIndex(ByRef Handle As IntPtr) As Integer
        Dim EventMaskDetail As EventMaskDetail
        Dim c As Integer

        For c = 0 To _EventMasks.Count - 1
            EventMaskDetail = _EventMasks(c)
            If EventMaskDetail.Handle.Equals(Handle) Then
                Return c
            End If
        Next

        Return -1
    End Function
End Class

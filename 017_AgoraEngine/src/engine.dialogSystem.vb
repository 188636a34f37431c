' Shows one of four kinds of engine dialog: system warning, system error, debug report or timed
' message. All four are built from one tabbed form by keeping only the tab that matches
' FormCategory. A caller must set FormCategory and FormDetails before the form loads, because the
' Load handler reads them to fill the labels and text boxes. Cancelled starts as True and becomes
' False only through a Continue button or the message timer. Warning and debug details can be
' copied to the clipboard or saved to a text file.
Option Strict Off
Option Explicit On
Partial Friend Class fmSystemDialog
    ''' <summary>
    ''' Cast by category when read: csEngineFormSystemWarning for warning, error and message, and
    ''' csEngineFormDebug for debug.
    ''' </summary>
    Public FormDetails As Object
    ''' <summary>
    ''' Picks the tab, title and default button in the Load and Activated handlers. Categories not
    ''' handled in Load leave every tab in place.
    ''' </summary>
    Public FormCategory As LS_ENGINE_WIN_DIALOG_CAT
    ''' <summary>
    ''' Stays True if the window is closed any way other than a Continue button or the message
    ''' timer.
    ''' </summary>
    Public Cancelled As Boolean
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Marks the dialog as cancelled first, so closing it from the title bar reports cancellation.
    ''' Any exception, such as FormDetails holding the wrong type, is discarded and the form keeps
    ''' whatever was filled in before the failure.
    ''' </summary>
    Private Sub fmSystemDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Cancelled = True
        Try
            Me.MessageCloseTimer.Enabled = False
            Me.ShowIcon = False
            Select Case FormCategory
                Case LS_ENGINE_WIN_DIALOG_CAT.IS_SYSTEM_WARNING, LS_ENGINE_WIN_DIALOG_CAT.IS_SYSTEM_ERROR
                    Dim details As csEngineFormSystemWarning = CType(FormDetails, csEngineFormSystemWarning)
                    ' Uses a bare line feed. The label shows it as a line break, and the save
                    ' handler writes the label text to the file as it is.
                    LbSystemWarningProductName.Text = "Problem found in Module " & details.ProductName & vbLf & "Will continue program"
                    ' Builds a multi-line report with tab-aligned fields, followed by a blank line
                    ' and the detailed message. The copy and save handlers reuse this text
                    ' unchanged.
                    TxSystemWarningDetails.Text = "Module: " & vbTab & vbTab & details.ProductName _
                                                  & vbCrLf & "Computer: " & vbTab & details.ComputerName & _
                                                  "  OS: " & OS_Version() & vbCrLf & "Culture :" & vbTab & vbTab & System.Globalization.CultureInfo.CurrentCulture.EnglishName.ToString() _
                                                  & vbCrLf & "Date: " & vbTab & vbTab & System.DateTime.Now.ToString _
                                                  & vbCrLf & "Version: " & vbTab & vbTab & details.Version & vbCrLf & vbCrLf _
                                                  & ConvertCrToCrLf(details.DetailedMessage)
                    OnlyShowTab("tbSystemWarning")
                    If FormCategory = LS_ENGINE_WIN_DIALOG_CAT.IS_SYSTEM_WARNING Then
                        Me.Text = "System Warning"
                    Else
                        Me.Text = "System Error"
                    End If
                Case LS_ENGINE_WIN_DIALOG_CAT.IS_DEBUG
                    OnlyShowTab("tbDebug")
                    Me.Text = "Debug"
                    Dim _details As csEngineFormDebug = CType(FormDetails, csEngineFormDebug)
                    LbDebugProductName.Text = _details.ProductName
                    TxDebugDetails.Text = ConvertCrToCrLf(_details.DetailedMessage)
                ' Both icons are set to the same Top, so only the visible one shows in that spot.
                ' The title set here is then replaced by ProductName.
                Case LS_ENGINE_WIN_DIALOG_CAT.IS_MESSAGE
                    OnlyShowTab("tbMessage")
                    Me.Text = "Message"
                    Dim _details As csEngineFormSystemWarning = CType(FormDetails, csEngineFormSystemWarning)
                    If _details.IsWarning Then
                        pcMessageInfo.Visible = False
                        pcMessageWarning.Visible = True
                    Else
                        pcMessageInfo.Visible = True
                        pcMessageWarning.Visible = False
                    End If
                    pcMessageWarning.Top = pcMessageInfo.Top
                    Me.Text = ConvertCrToCrLf(_details.ProductName)
                    LbMessageTitle.Text = ConvertCrToCrLf(_details.ProductName)
                    txMessage.Text = ConvertCrToCrLf(_details.DetailedMessage)
                    System.Windows.Forms.Application.DoEvents()
                    ' A positive Seconds value closes the dialog automatically. For example, 5
                    ' gives an Interval of 5000 ms. A value of zero or less leaves the timer off,
                    ' so the user must press Continue.
                    If _details.Seconds > 0 Then
                        MessageCloseTimer.Interval = _details.Seconds * 1000
                        MessageCloseTimer.Enabled = True
                        MessageCloseTimer.Start()
                    End If
            End Select

        Catch ex As Exception
        End Try
    End Sub
    Private Sub fmSystemDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Brings the window to the front and then puts focus on the Continue button of the visible
        ' tab. The message category has no case here.
        Me.Activate()
        Try
            Select Case FormCategory
                Case LS_ENGINE_WIN_DIALOG_CAT.IS_SYSTEM_WARNING, LS_ENGINE_WIN_DIALOG_CAT.IS_SYSTEM_ERROR
                    CmSystemWarnContinue.Select()
                Case LS_ENGINE_WIN_DIALOG_CAT.IS_DEBUG
                    cmDebugContinue.Select()
            End Select
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Normalises every line ending to CrLf, which the multi-line text boxes need to show line
    ''' breaks. Existing CrLf pairs and bare Cr are first swapped for a placeholder, so the later Lf
    ''' step does not turn them into Cr Cr Lf. Example: "a" Cr "b" Lf "c" CrLf "d" becomes "a", "b",
    ''' "c", "d" joined by CrLf.
    ''' </summary>
    Private Function ConvertCrToCrLf(ByRef Value As String) As String
        Dim temp As String = Replace(Value, vbCrLf, "{.CRLF.}")
        temp = Replace(temp, vbCr, "{.CRLF.}")
        temp = Replace(temp, vbLf, vbCrLf)
        Return Replace(temp, "{.CRLF.}", vbCrLf)
    End Function
    Private Sub OnlyShowTab(ByVal TabName As String)
        Try
            With tbDialog
                .Left = -1
                ' Moves the tab control up by its header height plus 3 and widens it past both
                ' form edges, so the tab strip is hidden and only the page content shows.
                .Top = -.ItemSize.Height - 3
                .Width = Me.Width + 2
                .Height = Me.Height
                Dim i As Short
                Dim again As Boolean
                ' Removing a page shifts the indexes of the pages after it, so the For loop exits
                ' after each removal and starts the scan again. The loop ends when only the named
                ' page is left. If no page has that name, every page is removed.
                Do
                    again = False
                    With tbDialog
                        For i = 0 To .TabCount - 1
                            If .TabPages(i).Name = TabName Then
                                .TabPages(i).Visible = True

                            Else
                                .TabPages.RemoveAt(i)
                                again = True
                                Exit For
                            End If
                        Next
                    End With
                Loop While again
            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps Environment.OSVersion to a display name by platform and version numbers. Win32Windows
    ''' is checked by minor version and Win32NT by major version. Any combination not listed,
    ''' including NT major 6 or higher, reaches the final "Unknown Windows Version".
    ''' </summary>
    Function OS_Version() As String
        Dim os As OperatingSystem = Environment.OSVersion
        With os
            Select Case .Platform
                Case PlatformID.Win32Windows
                    Select Case .Version.Minor
                        Case 0
                            Return "Windows 95"
                        Case 10
                            ' Only the low 16 bits of Build are compared, so the build number 2222
                            ' is matched even when the upper bits are set.
                            If (.Version.Build And &HFFFF) = 2222 Then
                                Return "Windows 98 Second Edition"
                            Else
                                Return "Windows 98"
                            End If
                        Case 90
                            Return "Windows Me"
                    End Select
                Case PlatformID.Win32NT
                    Select Case .Version.Major
                        Case 3
                            Return "Windows NT 3.51"
                        Case 4
                            Return "Windows NT 4.0"
                        Case 5
                            If .Version.Minor = 0 Then
                                Return "Windows 2000"
                            ElseIf .Version.Minor = 1 Then
                                Return "Windows XP"
                            ElseIf .Version.Minor = 2 Then
                                Return "Windows Server 2003"
                            Else
                                Return "Unknown Windows Version"
                            End If
                    End Select
            End Select
        End With
        Return "Unknown Windows Version"
    End Function
    Private Sub CmSystemWarnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmSystemWarnContinue.Click
        Cancelled = False
        Me.Close()
    End Sub
    Private Sub ckSystemWarningDontShow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckSystemWarningDontShow.CheckedChanged
        Dim details As csEngineFormSystemWarning = CType(FormDetails, csEngineFormSystemWarning)
        ' Stores the checkbox state in the DontShowAgain property of the details object, so
        ' whatever holds that object can read it after the dialog closes.
        details.DontShowAgain = (ckSystemWarningDontShow.CheckState = CheckState.Checked)
    End Sub

    Private Sub cmSystemWarningClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSystemWarningClipboard.Click
        System.Windows.Forms.Clipboard.SetDataObject(TxSystemWarningDetails.Text.ToString)
    End Sub

    Private Sub cmDebugContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDebugContinue.Click
        Cancelled = False
        Me.Close()
    End Sub

    Private Sub cmDebugCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDebugCopy.Click
        System.Windows.Forms.Clipboard.SetDataObject(TxDebugDetails.Text.ToString)
    End Sub

    ''' <summary>
    ''' FreeFile returns an unused file number. Output mode creates or overwrites the chosen file,
    ''' which gets the title label and then the full details text. Any error is shown in a message
    ''' box that uses the dialog's title.
    ''' </summary>
    Private Sub cmSystemWarningSaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmSystemWarningSaveToFile.Click
        Try
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim hFile As Integer
                hFile = FreeFile()
                FileOpen(hFile, SaveFileDialog1.FileName, OpenMode.Output)
                PrintLine(hFile, LbSystemWarningProductName.Text)
                PrintLine(hFile, TxSystemWarningDetails.Text)
                FileClose(hFile)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the warning save, but writes the debug product name and debug details.
    ''' </summary>
    Private Sub cmDebugSaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDebugSaveToFile.Click
        Try
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim hFile As Integer
                hFile = FreeFile()
                FileOpen(hFile, SaveFileDialog1.FileName, OpenMode.Output)
                PrintLine(hFile, LbDebugProductName.Text)
                PrintLine(hFile, TxDebugDetails.Text)
                FileClose(hFile)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Sub
    Private Sub cmMessageContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmMessageContinue.Click
        Me.Cancelled = False
        ' Disables the timer before closing so a pending tick cannot run after the user has
        ' already continued.
        Me.MessageCloseTimer.Enabled = False
        Me.Close()
    End Sub
    Private Sub MessageCloseTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MessageCloseTimer.Tick
        ' Auto-close counts as continuing, so Cancelled is False just as with the Continue button.
        Me.MessageCloseTimer.Stop()
        Me.MessageCloseTimer.Enabled = False
        Me.Cancelled = False
        Me.Close()
    End Sub
End Class

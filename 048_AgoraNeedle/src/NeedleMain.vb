' Holds the shared service objects that the rest of the program reaches through NeedleMain, such
' as the Agora facade, string, call-stack and debug helpers, the status form and window metrics.
' It also holds general helpers: message boxes that honour silent running and suspend the status
' form, time-ordered unique id strings, whole-file byte and text I/O, a basic e-mail check, and
' modal dialogs for text input, combo choice, the about box and lookups. EnsureInitialised loads
' the icon table and picks the default icon style. Icon lookups in InputMessageBox and frmAbout
' read that table, so it should run first; repeat calls do nothing.
Option Explicit On
Option Strict On

Imports Agora
Imports ADODB
Imports EDT = EnvDTE


Module NeedleMain

#Region "Hooks"

  Friend Const ProjectDisplayName As String = "Needle"

#End Region

#Region " Property Get dot ations "

  Friend oAgora As New AgoraFacade

  Friend [String] As New _String
  Friend CallStack As New CallStack
  Friend ObjectTool As New ObjectTool
  Friend Interop As New Interop
  Friend Debug As New Debug
  Friend ResourceManager As New ResourceManager
  Friend FormValidation As New FormValidation
  Friend WindowMetrics As New WindowMetrics
  Friend SystemIcons As New SystemIcons
  Friend StatusForm As New StatusForm
  Friend FormsControlFunctions As New FormsControlFunctions
  Friend SqlHandlerMiscellaneous As New SqlHandlerMiscellaneous
  Friend WindowManager As New WindowManagement
  Friend frmSystem As New frmSystem
  Friend ConnectionTransactionHandler As New ConnectionTransactionHandler

  Public ReadOnly Property IsInitialised() As Boolean
    Get
      Return _IsInitialised
    End Get
  End Property

  ''' <summary>
  ''' Only the first call does the work; the flag is set last, so a throw part-way lets a later call
  ''' try again.
  ''' </summary>
  Friend Sub EnsureInitialised()
    ' Set the public variables
    If _IsInitialised Then
      Exit Sub
    End If
    ' Loads icons from this executing assembly; until this runs, IconHashTable is Nothing.
    IconHashTable = ResourceManager.IconHashTableGet(System.Reflection.Assembly.GetExecutingAssembly)
    ' Users with visual styles enabled get the Xp16 style, others TrueColour16.
    If VisualStyles.VisualStyleInformation.IsEnabledByUser Then
      _DefaultIconStyle = Agora.Needle.IconManager.IconStyle.Xp16
    Else
      _DefaultIconStyle = Agora.Needle.IconManager.IconStyle.TrueColour16
    End If
    _IsInitialised = True
  End Sub

  Private _IsInitialised As Boolean
  Friend IsAboutFormShowing As Boolean
  Friend IconHashTable As Collections.Hashtable

#End Region

#Region " Project ClientGroup"

  Public Property ProjectClientGroup() As String
    Get
      Return _ProjectClientGroup
    End Get
    Set(ByVal Value As String)
      _ProjectClientGroup = Value
    End Set
  End Property

  ''' <summary>
  ''' The client group under which InputMessageBox and InputComboBox load and save their window
  ''' metrics.
  ''' </summary>
  Private _ProjectClientGroup As String = "Needle"

#End Region

#Region " Simple Functions "

  ''' <summary>
  ''' MessageBox exception wrapper that screens out all MessageBox calls from
  '''  the StatusForm while a modal operation is taking place.  This is because
  '''  of a microsoft bug that stops the user from clicking on the ok or cancel
  '''  button.  Don't use for critical message boxes.
  ''' </summary>
  ''' <param name="Text">The sText to be displayed on the MessageBox</param>
  ''' <param name="Caption">The Caption of the MessageBox </param>
  ''' <param name="Buttons">The Buttons to be displayed on the MessageBox</param>
  ''' <param name="Icon">The Icon to be displayed on the MessageBox</param>
  ''' <param name="Owner">The Owning window of the MessageBox</param>
  ''' <returns>The DialogResult button value</returns>
  Public Function SafeMessage(ByVal Text As String,
                              Optional ByVal Caption As String = "",
                              Optional ByVal Buttons As System.Windows.Forms.MessageBoxButtons =
                                            System.Windows.Forms.MessageBoxButtons.OK,
                              Optional ByVal Icon As System.Windows.Forms.MessageBoxIcon =
                                            System.Windows.Forms.MessageBoxIcon.Hand,
                              Optional ByVal Owner As System.Windows.Forms.IWin32Window = Nothing) _
                              As System.Windows.Forms.DialogResult

    ' Errors anywhere below are passed over, so StatusForm.Resume is still reached after a failed
    ' Show or Translate.
    On Error Resume Next

    StatusForm.Suspend()

    ' An empty caption becomes the translated "@VISION" text.
    If Caption = "" Then Caption = oAgora.Translate("@VISION")

    ' In silent running no box is shown; the answer is the default for the buttons, and nothing is
    ' translated or logged.
    If oAgora.Data.IsSilentRunning Then
      SafeMessage = ConvertMessageBoxButtonsToDefaultDialogResult(Buttons)
    Else
      Text = oAgora.Translate(Text)
      If Owner Is Nothing Then
        SafeMessage = System.Windows.Forms.MessageBox.Show(Text, Caption, Buttons, Icon)
      Else
        SafeMessage = System.Windows.Forms.MessageBox.Show(Owner, Text, Caption, Buttons, Icon)
      End If
      ' Hand and Error share one MessageBoxIcon value, so calls using the default icon are logged
      ' too, with the text tagged with the button the user chose.
      If Icon = MessageBoxIcon.Error Or Icon = MessageBoxIcon.Exclamation Then
        oAgora.Debug.Log([String].TagText(Text, SafeMessage.ToString, ">"))
      End If
    End If

    StatusForm.Resume()

  End Function

  ''' <summary>
  ''' OK and OKCancel give OK, RetryCancel gives Cancel, YesNo and YesNoCancel give Yes,
  ''' AbortRetryIgnore gives Ignore; any other value falls through to DialogResult.None.
  ''' </summary>
  Private Function ConvertMessageBoxButtonsToDefaultDialogResult(ByVal Buttons As System.Windows.Forms.MessageBoxButtons) _
                                                                                                    As DialogResult
    Select Case Buttons
      Case System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxButtons.OKCancel
        Return System.Windows.Forms.DialogResult.OK
      Case System.Windows.Forms.MessageBoxButtons.RetryCancel
        Return System.Windows.Forms.DialogResult.Cancel
      Case System.Windows.Forms.MessageBoxButtons.YesNo
        Return System.Windows.Forms.DialogResult.Yes
      Case System.Windows.Forms.MessageBoxButtons.YesNoCancel
        Return System.Windows.Forms.DialogResult.Yes
      Case System.Windows.Forms.MessageBoxButtons.AbortRetryIgnore
        Return System.Windows.Forms.DialogResult.Ignore
    End Select
  End Function

  ''' <summary>
  ''' Serialise to String - converts date to a unique, ordered, "human" String
  ''' </summary>
  ''' <param name="d">DateTime object to be serialised</param>
  Public Function GetSerialisedString(ByVal d As DateTime) As String
    Const Limit As Integer = 3600
    Dim myCount As Integer
    Dim myName As String
    Dim myMillisecond As String
    Dim myStringPart1 As String
    Dim myRandomNumber As String

    Dim s As New System.Text.StringBuilder

    s.Append(NumberToText(d.Year, 9999))
    s.Append(NumberToText(d.Month, 12))
    s.Append(NumberToText(d.Day, 31))
    s.Append(NumberToText(d.Hour, 23))
    s.Append(NumberToText(d.Minute, 59))
    s.Append(NumberToText(d.Second, 59))

    myStringPart1 = s.ToString
    ' Names are kept only for the current second; once the second changes, the list is emptied, so
    ' duplicates are only checked within one second.
    If _LastSerialisedStringCheckPoint <> myStringPart1 Then
      'Done a second, start again. Not thread safe ( but it doesn't matter much..)
      ' keeps guessing once it gets full.
      _LastSerialisedStringCheckPoint = myStringPart1
      _LastSerialisedStrings.Clear()
    End If
    s.Append(NumberToText(d.Millisecond, 999))

    ' A random value from 0 to 3599, padded to two characters because 3600 encodes to two.
    s.Append(NumberToText(myRandom.Next(Limit), Limit))
    myCount = 0
    myName = s.ToString

    ' On a collision it waits 30 ms and rebuilds the tail from the current millisecond and a new
    ' random number. The date and second part still comes from d. After 3600 retries it warns and
    ' returns the colliding name.
    Do While _LastSerialisedStrings.Contains(myName)
      'We have a collision, just use a new random number and hope it solves it.
      _LastSerialisedCollisionCount += 1
      myCount += 1
      If myCount > Limit Then
        oAgora.Debug.Warning("Can't generate new serialised String")
        Return myName
      End If
      Threading.Thread.Sleep(30)
      myMillisecond = NumberToText(Now.Millisecond, 999)
      myRandomNumber = NumberToText(myRandom.Next(Limit), Limit)
      myName = myStringPart1 & myMillisecond & myRandomNumber
    Loop
    _LastSerialisedStrings.Add(myName)
    Return myName
  End Function

  Private _LastSerialisedStringCheckPoint As String
  Private _LastSerialisedCollisionCount As Integer
  Private _LastSerialisedStrings As New List(Of String)
  ''' <summary>
  ''' Ticks are reduced below Integer.MaxValue so CInt cannot overflow when seeding.
  ''' </summary>
  Private myRandom As New Random(CInt(Now.Ticks Mod 2147483646L))
  ''' <summary>
  ''' Pads with leading "0" to the encoded width of MaxNumber. For example, 7 with a MaxNumber of
  ''' 999 gives "07". Longer values are never cut, and a MaxNumber of 0 means no padding.
  ''' </summary>
  Private Function NumberToText(ByVal Number As Integer, Optional ByVal MaxNumber As Integer = 0) As String
    Dim s As String
    Dim myMaxLength As Integer
    s = NumberToTextHelper(Number)
    If MaxNumber > 0 Then
      myMaxLength = NumberToText(MaxNumber).Length
      If s.Length < myMaxLength Then
        Return New String("0"c, myMaxLength - s.Length) & s
      Else
        Return s
      End If
    Else
      Return s
    End If
  End Function

  ''' <summary>
  ''' Base-62 encoding: 0-9 become "0"-"9", 10-35 become "A"-"Z", and 36-61 become "a"-"z". Larger
  ''' values recurse on quotient and remainder, so 100 = 1*62+38 gives "1c". Callers here pass only
  ''' non-negative values.
  ''' </summary>
  Private Function NumberToTextHelper(ByVal Number As Integer) As String
    Const ZeroInAscii As Integer = 48
    Const AInAscii As Integer = 65
    Const LowerAInAscii As Integer = 97
    Const MaxSingleDigit As Integer = 9
    Const MaxSingleChar As Integer = 35
    Const MaxSingleAsciiDigit As Integer = 61
    Dim myChar As Integer
    Dim myQuotient As Integer
    Dim myRemainder As Integer

    If Number <= MaxSingleDigit Then
      myChar = ZeroInAscii + Number
    ElseIf Number <= MaxSingleChar Then
      myChar = AInAscii + Number - 10
    ElseIf Number <= MaxSingleAsciiDigit Then
      myChar = LowerAInAscii + Number - (MaxSingleChar + 1)
    Else
      myQuotient = Number \ (MaxSingleAsciiDigit + 1)
      myRemainder = Number - (myQuotient * (MaxSingleAsciiDigit + 1))
      Return NumberToTextHelper(myQuotient) & NumberToTextHelper(myRemainder)
    End If
    Return Chr(myChar).ToString
  End Function

#End Region

#Region " File Functions "

  ''' <summary>
  ''' Reads the whole file. Any failure, including a file too long for CInt, is logged and gives
  ''' Nothing. Close in Finally runs again after the normal close, which has no further effect.
  ''' </summary>
  Public Function FileToByteArray(ByVal FileName As String) As Byte()
    'Objects
    Dim fs As System.IO.FileStream = Nothing
    Dim br As System.IO.BinaryReader = Nothing
    'Begin
    Try
      fs = New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
      br = New System.IO.BinaryReader(fs)
      'Read and return the data from the file.
      FileToByteArray = br.ReadBytes(CInt(br.BaseStream.Length))
      'Clean up.
      br.Close()
      fs.Close()
    Catch ex As Exception
      oAgora.Debug.Warning("Error reading file", FileName, ex.Message)
      FileToByteArray = Nothing
    Finally
      If br IsNot Nothing Then br.Close()
      If fs IsNot Nothing Then fs.Close()
    End Try
  End Function

  ''' <summary>
  ''' If either read fails, its Nothing array makes the length sum throw, and the catch returns
  ''' Nothing.
  ''' </summary>
  Public Function FileToByteArray(ByVal FileName1 As String, ByVal FileName2 As String) As Byte()
    Try
      ' Get the data from the first file.
      Dim data1() As Byte = FileToByteArray(FileName1)

      ' Get the data from the second file.
      Dim data2() As Byte = FileToByteArray(FileName2)

      ' Create an array large enough to hold both files of data.
      Dim fileData(data1.Length + data2.Length - 1) As Byte

      ' Copy the first data into the fileData() array.
      data1.CopyTo(fileData, 0)

      ' Copy the second data into the fileData() array.
      data2.CopyTo(fileData, data1.Length)

      Return fileData

    Catch ex As Exception
      Return Nothing
    End Try
  End Function


  ''' <summary>
  ''' FileMode.Create truncates an existing file, so a failure part-way leaves a partial file. A
  ''' Nothing array throws on File.Length and returns False.
  ''' </summary>
  Public Function ByteArrayToFile(ByVal File() As Byte, ByVal FileName As String) As Boolean
    'Objects
    Dim fs As System.IO.FileStream = Nothing
    Dim bw As System.IO.BinaryWriter = Nothing
    Dim intCount As Integer
    'Begin
    Try
      fs = New System.IO.FileStream(FileName, IO.FileMode.Create)
      bw = New System.IO.BinaryWriter(fs)
      'Write the data from the column to the file.
      For intCount = 0 To File.Length - 1
        bw.Write(File(intCount))
      Next
      'Clean up.
      bw.Close()
      fs.Close()
      Return True
    Catch ex As Exception
      oAgora.Debug.Warning("Error writing file", FileName, ex.Message)
      Return False
    Finally
      If bw IsNot Nothing Then bw.Close()
      If fs IsNot Nothing Then fs.Close()
    End Try
  End Function

  Public Function StringToFile(ByVal s As String, ByVal FileName As String) As Boolean
    Try
      ' StreamWriter overwrites any existing file and writes UTF-8.
      Using swOut As New System.IO.StreamWriter(FileName)
        swOut.Write(s)
      End Using
      StringToFile = True
    Catch ex As Exception
      oAgora.Debug.Warning("Error writing file", FileName, ex.Message)
      StringToFile = False
    End Try
  End Function

  ''' <summary>
  ''' Tries to open the file for read and write. The catch order matters: FileNotFoundException
  ''' derives from IOException, so a missing file counts as not in use, while other IO errors such
  ''' as a sharing violation count as in use. Any other exception is logged and treated as not in
  ''' use.
  ''' </summary>
  Public Function IsFileInUse(ByVal FileName As String) As Boolean
    Try
      Dim s As New System.IO.FileStream(FileName, IO.FileMode.Open)
      s.Close()
      IsFileInUse = False
    Catch ex As IO.FileNotFoundException
      IsFileInUse = False
    Catch ex As IO.IOException
      IsFileInUse = True
    Catch ex As Exception
      Debug.Diagnostic(ex.Message)
      IsFileInUse = False
    End Try
  End Function

#End Region

#Region " Validation Functions "

  Public Function CheckEmailAddressBasic(ByVal Value As String, _
                                         Optional ByVal MaxLength As Integer = 255, _
                                         Optional ByVal IsRequired As Boolean = True) As Boolean
    ' An empty or Nothing value passes only when the field is optional.
    If Value Is Nothing OrElse Value.Length = 0 Then
      Return Not IsRequired
    End If
    If Value.Length > MaxLength Then Return False
    ' Only letters, digits, "-", "_", "@" and "." are allowed.
    If Not Text.RegularExpressions.Regex.IsMatch(Value, "^[-A-Za-z0-9_@.]+$") Then Return False
    Dim myIndex As Integer = Value.IndexOf("@"c)
    ' There must be exactly one "@", not first and with at least three characters after it.
    If myIndex <= 0 Or myIndex + 3 >= Value.Length Then Return False
    If Value.IndexOf("@"c, myIndex + 1) >= 0 Then Return False
    myIndex = Value.LastIndexOf("."c)
    If myIndex < 0 Or myIndex <= (Value.IndexOf("@"c) + 1) Then Return False
    Return True
  End Function


#End Region

#Region " Miscellaneous "

  ''' <summary>
  ''' Shows the message read-only in a modal viewer, and its help button runs the caller's handler.
  ''' </summary>
  Public Sub Report( _
      ByVal Title As String, _
      ByVal WindowMetrics As WindowMetricDetail, _
      ByVal Message As String, _
      ByVal HelpClickAddress As EventHandler)

    Dim myViewer As New Needle.TextViewer(WindowMetrics, False)

    AddHandler myViewer.cmdHelp.Click, HelpClickAddress

    myViewer.txtMessage.Text = Message
    ' Puts the caret at the start with nothing selected.
    myViewer.txtMessage.Select(0, 0)
    myViewer.Text = Title

    myViewer.ShowDialog()

  End Sub

  ''' <summary>
  ''' Shows a modal text prompt. If OK is not clicked, it sets IsCancelled and returns an empty
  ''' string; otherwise it returns the entered text.
  ''' </summary>
  Public Function InputMessageBox(ByVal Prompt As String, _
                                      ByVal DefaultValue As String, _
                                      ByRef IsCancelled As Boolean, _
                                      ByVal Icon As Drawing.Icon, _
                                      Optional ByVal Caption As String = "") As String
    'Use this instead of VB6.InputBox, allows two lines

    Dim myForm As New frmInputBox

    If Caption = "" Then Caption = oAgora.Translate("@VISION")
    ' The fallback icon comes from IconHashTable, so EnsureInitialised must have run.
    If Icon Is Nothing Then Icon = ResourceManager.IconGet(IconHashTable, "Element View", IconManager.IconStyle.TrueColour16)

    NeedleMain.WindowMetrics.LoadToForm(myForm, NeedleMain.ProjectClientGroup, "wmInputBox")
    myForm.Text = Caption
    myForm.Icon = Icon
    myForm.txtInput.Text = DefaultValue
    myForm.lblPrompt.Text = Prompt
    myForm.SizeGripStyle = Windows.Forms.SizeGripStyle.Hide
    myForm.ShowDialog()

    If Not myForm.IsOkClicked Then
      IsCancelled = True
      Return ""
    End If
    IsCancelled = False
    Return myForm.txtInput.Text

  End Function

  ''' <summary>
  ''' Returns without showing anything when the name is empty, the icon is Nothing or
  ''' IsAboutFormShowing is set.
  ''' </summary>
  Public Sub ShowAbout(ByVal ProductName As String, ByVal ProductIcon As Drawing.Icon, Optional ByVal IsModal As Boolean = True)
    'Shows a generic about box for the Needle

    If ProductName = "" Then Exit Sub
    If ProductIcon Is Nothing Then Exit Sub
    If IsAboutFormShowing Then Exit Sub

    Dim myForm As New frmAbout

    ' A single "&" in label text marks a mnemonic, so it is doubled to show "Q&A" literally.
    If ProductName.Contains("Q&A") Then
      ProductName = ProductName.Replace("Q&A", "Q&&A")
    End If

    myForm.lblProductName.Tag = ""
    myForm.lblProductName.Text = ProductName & " (" & oAgora.Translate("@VERSION") & " " & _
                                 oAgora.Direct.LocalClient.Engine.System.Version & ")" & vbCrLf

    'Set the image to the correct size/position
    myForm.picIcon.Image = ProductIcon.ToBitmap()
    ' A picture box wider than the icon shrinks to the icon's size and moves by half the
    ' difference to stay centred. For example, a 48-wide box and a 32-wide icon move it right by
    ' 8.
    If myForm.picIcon.Width > ProductIcon.Width Then
      myForm.picIcon.Top += (myForm.picIcon.Height - ProductIcon.Height) \ 2
      myForm.picIcon.Left += (myForm.picIcon.Width - ProductIcon.Width) \ 2
      myForm.picIcon.Width = ProductIcon.Width
      myForm.picIcon.Height = ProductIcon.Height
    End If

    myForm.Synchronise()

    If IsModal Then
      myForm.ShowDialog()
    Else
      myForm.Show()
    End If

  End Sub

  Public ReadOnly Property DefaultIconStyle() As IconManager.IconStyle
    Get
      Return _DefaultIconStyle
    End Get
  End Property

  Private _DefaultIconStyle As IconManager.IconStyle = IconManager.IconStyle.Xp16

#End Region

#Region " Input. "

  ''' <summary>
  ''' Lists Values in a drop-down, with each item tagged with its index. If OK is not clicked, it
  ''' sets IsCancelled and returns -1; otherwise it returns the form's Result.
  ''' </summary>
  Public Function InputComboBox(ByVal Prompt As String, _
                                ByVal Values As List(Of String), _
                                ByVal DefaultIndex As Integer, _
                                ByRef IsCancelled As Boolean, _
                                Optional ByVal Caption As String = "", _
                                Optional ByVal HelpKey As String = "", _
                                Optional ByVal Icon As Drawing.Icon = Nothing _
                                ) As Integer

    Dim myForm As New frmInputCombo
    Dim myLC As Integer
    Dim myItem As ComboBoxItem


    myForm.HelpKey = HelpKey
    If Caption = "" Then Caption = oAgora.Translate("@VISION")
    ' Unlike InputMessageBox, no fallback icon is loaded when none is passed.
    If Icon IsNot Nothing Then myForm.Icon = Icon

    NeedleMain.WindowMetrics.LoadToForm(myForm, NeedleMain.ProjectClientGroup, "wmInputComboBox")

    myForm.Text = Caption
    myForm.lblPrompt.Text = Prompt

    With myForm.cboItems
      .DropDownStyle = ComboBoxStyle.DropDownList
      .Items.Clear()
      .DisplayMember = "Text"

      For myLC = 0 To Values.Count - 1
        myItem = New ComboBoxItem(Values(myLC))
        myItem.Tag = myLC
        .Items.Add(myItem)
      Next
      ' DefaultIndex must lie between -1 and Values.Count - 1, or setting SelectedIndex throws.
      .SelectedIndex = DefaultIndex
      .Focus()

    End With

    myForm.ShowDialog()

    If Not myForm.IsOkClicked Then
      IsCancelled = True
      Return -1
    End If

    IsCancelled = False
    Return myForm.Result

  End Function

#End Region

#Region " Lookup "

  ''' <summary>
  ''' Returns the selected items of the dialog's list, or Nothing when the result is not valid or
  ''' the dialog throws. The error is only traced in development mode.
  ''' </summary>
  Public Function Lookup(ByVal Data As Agora.Needle.Lookup.DetailBasic) As ListView.SelectedListViewItemCollection

    Try

      Dim myDailog As New LookupBasic(Data)
      myDailog.ShowDialog()

      If Not myDailog.IsResultValid Then Return Nothing
      Return myDailog.lvItem.SelectedItems

    Catch ex As Exception
      Debug.Diagnostic(ex.Message)
    End Try

    Return Nothing

  End Function

#End Region

End Module

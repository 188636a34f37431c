Imports System.Runtime.InteropServices
''' <summary>
''' Looks up shell file associations and their icons through shell32.
''' </summary>
Public Class SystemIcons

    Private Const ERROR_FILE_NO_ASSOCIATION As Integer = 31
    Private Const ERROR_FILE_NOT_FOUND As Integer = 2
    Private Const ERROR_PATH_NOT_FOUND As Integer = 3
    ''' <summary>
    ''' FindExecutable returns values above 32 on success. Lower values are error codes.
    ''' </summary>
    Private Const ERROR_FILE_SUCCESS As Integer = 32

    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_SMALLICON As Integer = &H1
    Private Const SHGFI_LARGEICON As Integer = &H0

    ' Structure containing information about the icon for a file
    ' given by its file path.
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SHFILEINFO
        Public hIcon As IntPtr ' : icon
        Public iIcon As Integer ' : index of icon 
        Public dwAttributes As Integer ' : SFGAO_ flags 
        ''' <summary>
        ''' The 260 and 80 character buffers and the sequential field order must match the native
        ''' structure for marshalling.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=80)> _
        Public szTypeName As String
    End Structure

    <DllImport("shell32.dll")> _
    Public Shared Function FindExecutable(ByVal fileName As String, ByVal fileDir As String, ByVal buffer As System.Text.StringBuilder) As Integer
    End Function

    ' Getting the icon associated with a file.  
    <DllImport("shell32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SHGetFileInfo( _
    <MarshalAs( _
    UnmanagedType.VBByRefStr)> _
    ByRef pszPath As String, _
    ByVal dwFileAttributes As Integer, _
    ByRef psfi As SHFILEINFO, _
    ByVal cbFileInfo As Integer, _
    ByVal uFlags As Integer) As IntPtr
    End Function

    <DllImport("user32.dll", SetLastError:=True)> _
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function


    Public ReadOnly Property ImageList() As ImageList
        Get
            Return (NeedleMain.frmSystem.Icons)
        End Get
    End Property

    ''' <summary>
    ''' FileExtension is given without a dot because one is added, so "txt" gives a temp file ending
    ''' ".tmp.txt". The result is the small icon of the associated program, or the "unknown" icon if
    ''' there is none.
    ''' </summary>
    Public Function GetIconAssociatedWithFileExtension(ByVal FileExtension As String) As Icon

        Dim TempFilePath As String = ""
        Dim BaseTempPath As String = ""
        Dim fs As System.IO.FileStream
        Dim AssociatedExec As String

        Try
            'First create a temp file of the extension assigned to it
            BaseTempPath = IO.Path.GetTempFileName
            TempFilePath = BaseTempPath & "." & FileExtension
            ' The file must exist on disk for FindExecutable. It is closed so the delete in
            ' Finally can succeed.
            fs = System.IO.File.Create(TempFilePath)
            fs.Close()

            'Try and find the executable associated with the file.
            AssociatedExec = GetExecutableFilePathAssociatedWithFile(TempFilePath)

            'if there is no associated executable, then we don't
            'have a file to find an Icon for.
            If AssociatedExec = "" Then
                GetIconAssociatedWithFileExtension = NeedleMain.ResourceManager.IconGet("unknown", IconManager.IconStyle.TrueColour16)
                Exit Function
            End If

            'get the Icon associated with it
            GetIconAssociatedWithFileExtension = GetIconAssociatedWithFile(GetExecutableFilePathAssociatedWithFile(TempFilePath))
        Finally
            'Make sure the temporary files have been deleted
            If BaseTempPath <> "" Then System.IO.File.Delete(BaseTempPath)
            System.IO.File.Delete(TempFilePath)
        End Try

    End Function

    Private Function GetIconAssociatedWithFile(ByVal FilePath As String, Optional ByVal IsLargeIconRequired As Boolean = False) As Icon

        Dim fi As New SHFILEINFO
        Dim uFlags As Integer = SHGFI_ICON
        Dim ImageHandle As IntPtr

        If IsLargeIconRequired Then
            ' SHGFI_LARGEICON is zero, so this leaves the flags unchanged. Large is used whenever
            ' SMALLICON is absent.
            uFlags = uFlags Or SHGFI_LARGEICON
        Else
            uFlags = uFlags Or SHGFI_SMALLICON
        End If

        ' Allocate buffer for the paths.
        fi.szDisplayName = New String(Chr(0), 260)
        fi.szTypeName = New String(Chr(0), 80)

        ' Get the file information.
        ImageHandle = SHGetFileInfo(FilePath, 0, fi, Marshal.SizeOf(fi), uFlags)

        Dim Result As Icon = CType(Icon.FromHandle(fi.hIcon).Clone(), Icon)
        DestroyIcon(fi.hIcon)
        Return (Result)

    End Function

    ''' <summary>
    ''' Throws FileNotFoundException for codes 2 and 3. Returns "" when there is no association.
    ''' </summary>
    Private Function GetExecutableFilePathAssociatedWithFile(ByVal FilePath As String) As String

        Dim sb As New System.Text.StringBuilder(260)
        Dim Result As Integer

        ' Search for the executable file associated with the source
        Try
            Result = FindExecutable(IO.Path.GetFileName(FilePath), IO.Path.GetDirectoryName(FilePath), sb)
        Catch ex As DllNotFoundException
            ' No Windows shell on this system: no association is known.
            Return ("")
        End Try

        If (Result = ERROR_FILE_NOT_FOUND) Or (Result = ERROR_PATH_NOT_FOUND) Then
            Throw (New System.IO.FileNotFoundException)
        End If

        'The ERROR_FILE_NO_ASSOCIATION error is returned in Windows 2000 when there is no 
        'association. On Windows XP, the parameter just isn't set.
        If Result = ERROR_FILE_NO_ASSOCIATION Then
            Return ("")
        End If

        ' Return the absolute path to the associated application.
        If Result > ERROR_FILE_SUCCESS Then
            Return (sb.ToString)
        End If

        Return ("")

    End Function

End Class

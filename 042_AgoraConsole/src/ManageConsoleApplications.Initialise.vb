Partial Class ManageConsoleApplications
    ''' <summary>
    ''' Takes the installed application locations (lines of Installed.vcal; Nothing when the file is absent)
    ''' and fills the form; it must run before the form is shown.
    ''' </summary>
    Public Sub Initialise(ByVal ApplicationLocations As List(Of String))
        If ApplicationLocations Is Nothing Then ApplicationLocations = New List(Of String)
        _ApplicationLocations = ApplicationLocations
        InitialiseData()
        InitialiseForm()
        _IsInitialised = True
    End Sub
End Class

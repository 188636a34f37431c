''' <summary>
''' Menu command for one console application: the constructor sets its caption and icon, and Execute
''' selects the matching tree node.
''' </summary>
Public Class CommandConsoleApplicationSelect : Inherits Command

#Region "Variables"

    Private _Text As String
    Private _ApplicationIndex As Integer

#End Region

#Region "Members"

    Public Sub New(ByVal Text As String, ByVal ApplicationIndex As Integer, ByVal IconFile As String)
        _Text = Text
        _ApplicationIndex = ApplicationIndex
        Me.Text = LsSystem.oAgora.Translate(Text)
        Dim ProcessIcon As String = IconFile
        ' InStrRev's 1-based position of the last "\" works as a 0-based Substring start past it:
        ' "C:\Icons\app.ico" gives "app.ico", then ".ico" is cut off, leaving the key "app".
        ProcessIcon = ProcessIcon.Substring(InStrRev(ProcessIcon, "\", ProcessIcon.Length - 4))
        ProcessIcon = ProcessIcon.Substring(0, ProcessIcon.Length - 4)
        LsSystem.oNeedle.ResourceManager.IconHashTableAppendFromFile(LsSystem.IconHashTable, IconFile, ProcessIcon)
        IconHashTable = LsSystem.IconHashTable
        IconName = ProcessIcon
    End Sub

#End Region

#Region "Methods"

    Public Overrides Function Execute() As Boolean
        Dim OKPressed As Boolean

        Try
            ' An index outside the first root's children is caught and logged, and False is
            ' returned.
            LsSystem.oConsole.SetSelectedNode(LsSystem.frm.tvTree.Nodes(0).Nodes(_ApplicationIndex))
            OKPressed = True
        Catch ex As Exception
            LsSystem.oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try
        Return OKPressed
    End Function

#End Region

End Class

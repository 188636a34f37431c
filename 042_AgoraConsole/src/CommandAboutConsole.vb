''' <summary>
''' A command that opens the About box: its constructor builds a translated caption marked with an
''' access key and takes the "about" icon from the shared icon table, while Execute shows the About
''' dialog with the project's display name and its "console" icon.
''' </summary>
Public Class CommandAboutConsole : Inherits Command

#Region "Variables"

    ''' <summary>
    ''' Field initializers run before the constructor body, so this translated text is ready when
    ''' New applies the access key to it.
    ''' </summary>
    Private _Text As String = LsSystem.oNeedle.Agora.Direct.Culture.TransMes("@ABOUT%", "@VISION_CONSOLE")
    Private Const _AccessKey As Char = "A"c

#End Region

#Region "Constructors"

    Sub New()
        MyBase.New()
        Text = LsSystem.oNeedle.String.AccessKeyApply(_Text, _AccessKey)
        IconHashTable = LsSystem.IconHashTable
        IconName = "about"
    End Sub

#End Region

#Region "Methods"

    Public Overrides Function Execute() As Boolean
        ' Any failure showing the About box is swallowed and reported by
        ' returning False.
        Try
            LsSystem.oNeedle.ShowAbout(LsSystem.ProjectDisplayName, LsSystem.oNeedle.ResourceManager.IconGet(LsSystem.IconHashTable, "console", Agora.Needle.IconManager.IconStyle.Standard), True)
            Return True
        Catch ex As Exception
            ' Couldn't show help
            Return False
        End Try
    End Function

#End Region

End Class

Public Class CommandAboutConsoleApplication
    Inherits Command

    Private _ConsoleApplication As ConsoleApplication

    Public Sub New(ByVal ConsoleApplication As ConsoleApplication, Optional ByVal IsShowIcon As Boolean = False)
        ' Translation happens before the base constructor stores the caption, so the ID becomes
        ' the translated caption as well.
        MyBase.New(LsMain.oAgora.Translate("@ABOUT%", ConsoleApplication.Data.ConsoleTreeDisplayName))

        Me._ConsoleApplication = ConsoleApplication

        ' Icon data is attached only on request; otherwise IconHashTable and IconName stay
        ' Nothing.
        If IsShowIcon = True Then
            Me.IconHashTable = LsMain.IconHashTable
            Me.IconName = "about"
        End If

    End Sub

    Public Overrides Function Execute() As Boolean

        ' Returns True once ShowAbout completes; if it throws, a warning is logged and the
        ' function ends with the default False.
        Try

            Me._ConsoleApplication.ShowAbout()

            Return True

        Catch ex As Exception
            LsMain.oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try

    End Function

End Class

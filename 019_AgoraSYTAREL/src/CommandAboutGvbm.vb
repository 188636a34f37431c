Imports Agora.Console

''' <summary>
''' Shows the about box of budget management (Needle's about box with its name and icon).
''' </summary>
Public Class CommandAboutGvbm
	Inherits Command

	Public Sub New()
		MyBase.New(oAgora.Translate("@ABOUT"))
	End Sub

	Public Overrides Function Execute() As Boolean
		SytarelMain.oNeedle.ShowAbout(SytarelMain.ProjectDisplayName, SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Budget", Agora.Needle.IconManager.IconStyle.Large))
		Return True
	End Function

End Class

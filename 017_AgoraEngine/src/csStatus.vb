''' <summary>
''' An empty class whose constructor only runs the base constructor.
''' </summary>
Public Class csStatus
	Sub New()
		MyBase.New()
	End Sub
End Class

Imports Agora.Common.Base

Namespace Global.Agora.Common.UI

  ''' <summary>
  ''' Shared resources of the common UI libraries: the icon table that the grid's sort glyphs and
  ''' the designer/lookup forms read their images from (the .ico files under Icons/, embedded here).
  ''' </summary>
  Public NotInheritable Class CommonUiBase

    Private Shared _icons As Dictionary(Of String, Icon)

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Loads the icon table once; later calls do nothing.
    ''' </summary>
    Public Shared Sub Initialise()
      If _icons IsNot Nothing Then Exit Sub
      _icons = CommonBase.Resources.GetIconDictionary(GetType(CommonUiBase).Assembly)
    End Sub

    ''' <summary>
    ''' Icons keyed by style prefix and name, as CommonBase.Resources.GetIcon reads them.
    ''' </summary>
    Public Shared ReadOnly Property Icons() As Dictionary(Of String, Icon)
      Get
        Initialise()
        Return _icons
      End Get
    End Property

  End Class

End Namespace

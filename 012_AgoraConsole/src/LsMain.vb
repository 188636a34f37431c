Friend Module LsMain

  Friend Const ProjectClientGroup As String = "VisionConsole"

  Private _IsInitialised As Boolean
  Friend IconHashTable As Hashtable
  ''' <summary>
  ''' Initializers run in textual order; oAgora reads oNeedle, so oNeedle must stay declared
  ''' first.
  ''' </summary>
  Friend oNeedle As New Agora.Needle.Main
  Friend oAgora As Agora.Needle.AgoraFacade = oNeedle.Agora
  Friend StatusForm As New StatusForm

  ''' <summary>
  ''' Only the first call loads icons; IconHashTable is Nothing until then.
  ''' </summary>
  Friend Sub EnsureInitialised()

    If _IsInitialised Then Exit Sub

    'Load the icons required by this project.
    IconHashTable = oNeedle.ResourceManager.IconHashTableGet(System.Reflection.Assembly.GetExecutingAssembly())

    'All done here, so mark us as such...
    _IsInitialised = True

  End Sub

End Module

''' <summary>
''' ConsoleTreeItem leaves both checks abstract, so each derived item sets its own drop rules.
''' </summary>
Public Interface IDragDroppable


  'Used to determine if a drop should be allowed.
  Function IsDropAllowed(ByVal DraggedNode As TreeNodeExtender) As Boolean


  'Ensures that a drop target cannot be just about everything.
  Function IsDropAllowedWithoutTarget() As Boolean

End Interface

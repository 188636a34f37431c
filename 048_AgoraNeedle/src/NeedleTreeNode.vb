''' <summary>
''' Extends the tree node with icon index settings, its own check-box state, a spare rectangle and a
''' flag that bypasses the owning tree. Check changes made through Checked or CheckState go to the
''' NeedleTreeView that holds the node. While IsIgnoreEvents is set they are stored on the node
''' alone, and the same local store is used when the hand-off throws. The icon indexes all start at
''' -1 and are only stored and returned here.
''' </summary>
Public Class NeedleTreeNode
  Inherits Windows.Forms.TreeNode

#Region " Construction "

  Public Sub New()
  End Sub

  Public Sub New(ByVal Text As String)
    MyBase.New(Text)
  End Sub

#End Region

#Region " Properties "

#Region " Icon "

  ''' <summary>
  ''' The array is stored and returned by reference, so changing its elements changes the node's
  ''' setting.
  ''' </summary>
  Private _IconIndexesLeft() As Integer = {-1}

  Public Property IconIndexLeft() As Integer()
    Get
      Return _IconIndexesLeft
    End Get
    Set(ByVal Value As Integer())
      _IconIndexesLeft = Value
    End Set
  End Property

  Private _IconIndexNoChildren As Integer = -1

  Public Property IconIndexNoChildren() As Integer
    Get
      Return _IconIndexNoChildren
    End Get
    Set(ByVal Value As Integer)
      _IconIndexNoChildren = Value
    End Set
  End Property

  Private _IconIndexExpanded As Integer = -1

  Public Property IconIndexExpanded() As Integer
    Get
      Return _IconIndexExpanded
    End Get
    Set(ByVal Value As Integer)
      _IconIndexExpanded = Value
    End Set
  End Property

  Private _IconIndexExpandedNot As Integer = -1

  Public Property IconIndexExpandedNot() As Integer
    Get
      Return _IconIndexExpandedNot
    End Get
    Set(ByVal Value As Integer)
      _IconIndexExpandedNot = Value
    End Set
  End Property

#End Region

#Region " CheckBox "

  Private _IsCheckBox As Boolean
  Private _IsCheckBoxInteractive As Boolean
  ''' <summary>
  ''' Both getters read this field, but the setters write it only on the local path. Otherwise the
  ''' owning tree's SetCheckState is responsible for the change.
  ''' </summary>
  Private _CheckState As System.Windows.Forms.CheckState

#End Region

#Region " BoundsNew "
  ''' <summary>
  ''' This rectangle is only stored and returned here; nothing in this class reads it.
  ''' </summary>
  Private _BoundsNew As Drawing.Rectangle
#End Region

#Region " IsIgnoreEvents "
  ''' <summary>
  ''' Checked and CheckState test this flag to choose between storing the state locally and passing
  ''' it to the tree.
  ''' </summary>
  Private _IsIgnoreEvents As Boolean

  Public Property IsCheckBox() As Boolean
    Get
      Return _IsCheckBox
    End Get
    Set(ByVal value As Boolean)
      _IsCheckBox = value
    End Set
  End Property

  Public Property IsCheckBoxInteractive() As Boolean
    Get
      Return _IsCheckBoxInteractive
    End Get
    Set(ByVal value As Boolean)
      ' This also sets IsCheckBox to the same value, so turning interactivity off removes the
      ' check box as well.
      _IsCheckBox = value
      _IsCheckBoxInteractive = value
    End Set
  End Property

  Public Property Checked() As Boolean
    Get
      ' Indeterminate reads as checked here, so Checked alone cannot tell the two states apart.
      Return _CheckState = Windows.Forms.CheckState.Checked Or _
             _CheckState = Windows.Forms.CheckState.Indeterminate
    End Get
    Set(ByVal value As Boolean)
      Dim myCheckState As Windows.Forms.CheckState
      If value Then
        myCheckState = Windows.Forms.CheckState.Checked
      Else
        myCheckState = Windows.Forms.CheckState.Unchecked
      End If
      ' While IsIgnoreEvents is set the state is stored here directly; otherwise
      ' NeedleTreeView.SetCheckState handles it. Outside a NeedleTreeView the error is swallowed
      ' and the new state is stored here directly.
      If _IsIgnoreEvents Then
        _CheckState = myCheckState
      Else
        Try
          CType(TreeView, NeedleTreeView).SetCheckState(Me, myCheckState)
        Catch      'not important
          ' An exception thrown by SetCheckState itself also lands here. The new value is then
          ' stored locally even though the tree raised an error.
          _CheckState = myCheckState
        End Try
      End If
    End Set
  End Property

  Public Property CheckState() As Windows.Forms.CheckState
    Get
      Return _CheckState
    End Get
    Set(ByVal value As Windows.Forms.CheckState)
      ' Same rule as Checked: the value is stored here while IsIgnoreEvents is set or outside a NeedleTreeView.
      If _IsIgnoreEvents Then
        _CheckState = value
      Else
        Try
          CType(TreeView, NeedleTreeView).SetCheckState(Me, value)
        Catch      'not important
          _CheckState = value
        End Try
      End If
    End Set
  End Property

  Public Property BoundsNew() As Drawing.Rectangle
    Get
      Return _BoundsNew
    End Get
    Set(ByVal value As Drawing.Rectangle)
      _BoundsNew = value
    End Set
  End Property


#End Region

#Region " IsIgnoreEvents "

  Public Property IsIgnoreEvents() As Boolean
    Get
      Return _IsIgnoreEvents
    End Get
    Set(ByVal value As Boolean)
      _IsIgnoreEvents = value
    End Set
  End Property

#End Region

#End Region

End Class

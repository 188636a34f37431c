''' <summary>
''' Builds one shared AlchemyBase and the eleven translation accessor sections, then hands
''' AlchemyBase to each section's Initialize so they all work against the same base state. A caller
''' must construct the object first and then call Initialize with the engine. Only then do the
''' engine reference and the ControlTags section become reachable through that shared base.
''' </summary>
Public Class csAlchemyPublic

  ' Public Alchemy Dto Sections -------------------------------------------

  Friend AlchemyBase As csAlchemyBase

  ' Translation Accessor variables
  Public System As csAlchemySystem
  Public Product As csAlchemyProduct
  Public Field As csAlchemyField
  Public [Filter] As csAlchemyFilter
  Public Output As csAlchemyOutput
  Public ControlTags As csAlchemyControlTags
  Public Tree As csAlchemyTree
  Public Table As csAlchemyTable
  Public GUI As csAlchemyGUI
  Public FormatTabAttr As csAlchemyFormatTabAttr
  Public LookupDetails As csAlchemyLookupDetails

  ' Constructors
  Public Sub New()
    ' AlchemyBase is created before any section because every Initialize call below receives it.
    AlchemyBase = New csAlchemyBase()
    System = New csAlchemySystem()
    Product = New csAlchemyProduct()
    Field = New csAlchemyField()
    [Filter] = New csAlchemyFilter()
    Output = New csAlchemyOutput()
    ControlTags = New csAlchemyControlTags()
    Tree = New csAlchemyTree()
    Table = New csAlchemyTable()
    GUI = New csAlchemyGUI()
    FormatTabAttr = New csAlchemyFormatTabAttr()
    ' Every section is constructed before the first Initialize call runs.
    LookupDetails = New csAlchemyLookupDetails()
    ' Initialize method
    System.Initialize(Me.AlchemyBase)
    Product.Initialize(Me.AlchemyBase)
    Field.Initialize(Me.AlchemyBase)
    [Filter].Initialize(Me.AlchemyBase)
    Output.Initialize(Me.AlchemyBase)
    ControlTags.Initialize(Me.AlchemyBase)
    Tree.Initialize(Me.AlchemyBase)
    Table.Initialize(Me.AlchemyBase)
    GUI.Initialize(Me.AlchemyBase)
    FormatTabAttr.Initialize(Me.AlchemyBase)
    LookupDetails.Initialize(Me.AlchemyBase)
  End Sub

  ' Friend methods
  Friend Sub Initialize(ByRef pEngine As csEnginePublic)
    ' CLASS ObjAlachemyPublic METHODS INITIALIZATION----------------------------------------------------------------------
    Me.AlchemyBase.Engine = pEngine
    ' ---------------------------------------------------------------------------------------------------------------------
    Me.AlchemyBase.ControlTags = Me.ControlTags
  End Sub

End Class

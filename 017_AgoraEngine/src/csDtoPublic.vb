' Builds the sixteen DTO sections and wires them to the engine and the Alchemy accessor. The
' constructor only creates the sections. Initialize must then run to give each section the engine,
' and most of them the Alchemy object. Some sections also receive sibling sections, for example
' Query for Field and Tree. Last, Initialize attaches a new VBScript host to the Alchemy base and
' passes it both the engine and the Alchemy object.
Option Explicit On 

Public Class csDtoPublic

  ''' <summary>
  ''' Set only by Initialize and then passed to every section, so it is Nothing until Initialize
  ''' runs.
  ''' </summary>
  Friend Engine As csEnginePublic
  Friend Alchemy As csAlchemyPublic

  ' Public Dto Sections -------------------------------------------
  Public System As csDtoSystem
  Public User As csDtoUser
  Public UserAdmin As csDtoUserAdmin
  Public UserRemoteSecurity As csDtoUserRemoteSecurity
  Public SecurityView As csDtoSecurityView
  Public UserProfile As csDtoUserProfile
  Public Product As csDtoProduct
  Public Table As csDtoTable
  Public Language As csDtoLanguage
  Public [Query] As csDtoQuery
  Public Tree As csDtoTree
  Public TreeHierarchy As csDtoTreeHierarchy
  Public Field As csDtoField
  Public Dictionary As csDtoDictionary
  Public Category As csDtoCategory
  Public Store As csDtoStore


  ' CONSTRUCTOR

  Public Sub New()
    ' Every section exists after construction, so Initialize can pass sibling sections to each
    ' other in any order.
    Me.System = New csDtoSystem()
    Me.User = New csDtoUser()
    Me.UserAdmin = New csDtoUserAdmin()
    Me.UserRemoteSecurity = New csDtoUserRemoteSecurity()
    Me.SecurityView = New csDtoSecurityView()
    Me.UserProfile = New csDtoUserProfile()
    Me.Product = New csDtoProduct()
    Me.Table = New csDtoTable()
    Me.Language = New csDtoLanguage()
    Me.Query = New csDtoQuery()
    Me.Tree = New csDtoTree()
    Me.TreeHierarchy = New csDtoTreeHierarchy()
    Me.Field = New csDtoField()
    Me.Dictionary = New csDtoDictionary()
    Me.Category = New csDtoCategory()
    Me.Store = New csDtoStore()
  End Sub

  ' METHODS.

  Friend Sub Initialize(ByRef pEngine As csEnginePublic, ByRef pAlchemy As csAlchemyPublic)

    ' Stored before the section calls because most of them read Me.Alchemy.
    Me.Alchemy = pAlchemy
    '------------------------------------------------------------------------------------
    Me.Engine = pEngine
    '------------------------------------------------------------------------------------
    Me.System.Initialize(Me.Engine, Me.Alchemy)
    ' UserRemoteSecurity is handed over here but is initialized only two lines later; User gets
    ' the constructed instance, not an initialized one.
    Me.User.Initialize(Me.Engine, Me.Alchemy, Me.UserRemoteSecurity)
    Me.UserAdmin.Initialize(Me.Engine, Me.Alchemy)
    Me.UserRemoteSecurity.Initialize(Me.Engine, Me.Alchemy)
    Me.SecurityView.Initialize(Me.Engine)
    Me.UserProfile.Initialize(Me.Engine, Me.Alchemy)
    ' Table and Language are passed before their own Initialize calls on the next two lines.
    Me.Product.Initialize(Me.Engine, Me.Alchemy, Me.Table, Me.Language)
    Me.Table.Initialize(Me.Engine, Me.Alchemy)
    Me.Language.Initialize(Me.Engine, Me.Alchemy)
    Me.Query.Initialize(Me.Engine, Me.Alchemy)
    ' Field and Tree share the one Query section, initialized just above.
    Me.Field.Initialize(Me.Engine, Me.Alchemy, Me.Query)
    Me.Dictionary.Initialize(Me.Engine)
    Me.Category.Initialize(Me.Engine)
    Me.Tree.Initialize(Me.Engine, Me.Alchemy, Me.Query)
    Me.TreeHierarchy.Initialize(Me.Engine)
    Me.Store.Initialize(Me.Engine)
    ' CLASS ObjAlachemyPublic METHODS INITIALIZATION-------------------------------------------------
    Alchemy.AlchemyBase.curAlchemy.VbScript = New csVbScriptHost()
    ' Set the model for the parser
    Alchemy.AlchemyBase.curAlchemy.VbScript.ObjectEngineSet(pEngine)
    ' The script host gets the same engine and Alchemy objects the sections received, so scripts
    ' see the same shared state.
    Alchemy.AlchemyBase.curAlchemy.VbScript.ObjectAlchemySet(pAlchemy)
  End Sub

End Class

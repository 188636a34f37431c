' Represents one node of a parse tree, which is either a leaf holding a token's symbol, text,
' message and line position, or a branch holding a grammar rule, a reduction number and a list of
' child nodes. The constructor that is called fixes the kind. Each property then checks that kind
' and throws if it is read on the wrong kind of node.
#Region "Imports"

Imports System.Collections.Generic

Imports Agora.Engine.Gold

#End Region

Friend Class SyntaxNode
#Region " Member Variables "

	Private _symbol As Symbol
	Private _text As String
	Private _message As String
	Private _lineNo As Integer
	Private _LinePos As Integer

	Private _rule As Rule
       Private _reductionNumber As Integer
	''' <summary>
	''' Created for every node, leaves included, but only branch nodes can reach it through Nodes.
	''' </summary>
	Private _nodes As New List(Of SyntaxNode)


	''' <summary>
	''' Set only by the constructors and never changed afterwards, so a node keeps its kind for life
	''' and the property guards always give the same answer.
	''' </summary>
	Private _isLeafNode As Boolean = False

#End Region

#Region " Construction "

	Public Sub New(ByVal symbol As Symbol, ByVal text As String, ByVal message As String, ByVal lineno As Integer, ByVal linepos As Integer)
		_symbol = symbol
		_text = text
		_message = message
		_lineNo = lineno
		_LinePos = linepos

		_isLeafNode = True

	End Sub

	''' <summary>
	''' Leaves the reduction number at the Integer default of 0.
	''' </summary>
	Public Sub New(ByVal rule As Rule)
		_rule = rule
           _isLeafNode = False
       End Sub

       Public Sub New(ByVal rule As Rule, ByVal reductionNum As Integer)
           _rule = rule
           _reductionNumber = reductionNum
           _isLeafNode = False
       End Sub

#End Region

	Public ReadOnly Property IsLeafNode() As Boolean
		Get
			Return _isLeafNode
		End Get
	End Property

#Region " Branch Node Properties "

	Public ReadOnly Property Rule() As Rule
		Get
			' Branch-only properties share this guard, and leaf-only properties use the inverted
			' form.
			If _isLeafNode Then
				Throw New Exception("Rule Property Only Valid for Branch Nodes")
			End If
			Return _rule
		End Get
       End Property

       Public Property ReductionNumber() As Integer
           Get
               If _isLeafNode Then
                   Throw New Exception("ReductionNumber Property Only Valid for Branch Nodes")
               End If
               Return _reductionNumber
           End Get
           Set(ByVal value As Integer)
               Throw New Exception("ReductionNumber Property Only Valid for Branch Nodes")
           End Set
       End Property

	''' <summary>
	''' Returns the field itself rather than a copy, so callers build the tree by adding children to
	''' this list directly.
	''' </summary>
	Public ReadOnly Property Nodes() As List(Of SyntaxNode)
		Get
			If _isLeafNode Then
				Throw New Exception("Nodes Property Only Valid for Branch Nodes")
			End If
			Return _nodes
		End Get
	End Property

#End Region

#Region " Leaf Node Properties "

	Public ReadOnly Property Symbol() As Symbol
		Get
			If Not _isLeafNode Then
				Throw New Exception("Symbol Property Only Valid for Leaf Nodes")
			End If
			Return _symbol
		End Get
	End Property

	Public ReadOnly Property Text() As String
		Get
			If Not _isLeafNode Then
				Throw New Exception("Text Property Only Valid for Leaf Nodes")
			End If
			Return _text
		End Get
	End Property

	Public ReadOnly Property Message() As String
		Get
			If Not _isLeafNode Then
				Throw New Exception("Message Property Only Valid for Leaf Nodes")
			End If
			Return _message
		End Get
	End Property

	Public ReadOnly Property LineNo() As Integer
		Get
			If Not _isLeafNode Then
				Throw New Exception("LineNo Property Only Valid for Leaf Nodes")
			End If
			Return _lineNo
		End Get
       End Property

       Public ReadOnly Property LinePos() As Integer
           Get
               If Not _isLeafNode Then
                   Throw New Exception("LinePos Property Only Valid for Leaf Nodes")
               End If
               Return _LinePos
           End Get
       End Property

#End Region

End Class

/*
 * Adds a ContextObjectID converter to the shared XML builder and loader, and gives the loader
 * editing of the loaded document. The loader keeps a stack of nodes whose top is the current
 * element: reads and writes act on it. Insert, rename, move and remove change both the document
 * and the element on top. Nodes gathers matches under the current element and pushes them one at a
 * time.
 */
using System;
using Torvodex.Common.Tools.Xml;

namespace Torvodex.Reporting.Common
{
	public class XmlBuilder : Torvodex.Common.Tools.Xml.XmlBuilder
	{
		static XmlBuilder()
		{
			// Static constructors run before a class is first used, so the converter is registered
			// before any builder writes a ContextObjectID; the value is written as its ToString
			// text, and the loader parses it back through the string constructor.
			RegisterConverter( typeof(ContextObjectID), value => value.ToString() );
		}

		public XmlBuilder( string rootElement )
			: base(rootElement)
		{
		}

		public XmlBuilder( string rootElement, int version )
			: base(rootElement, version)
		{
		}

		/// <summary>Begins an element that carries one attribute.</summary>
		public void BeginElement< T >( string name, string attribute, T value )
		{
			BeginElement( name );
			AddAttribute( attribute, value );
		}
	}

	public class XmlLoader : Torvodex.Common.Tools.Xml.XmlLoader
	{
		static XmlLoader()
		{
			RegisterConverter( typeof(ContextObjectID), value => new ContextObjectID( value ) );
		}

		public XmlLoader( string xml )
			: base(xml)
		{
		}

		public XmlLoader( string xml, bool loadVersion )
			: base(xml, loadVersion)
		{
		}

		public XmlLoader( System.Xml.XmlDocument doc )
			: base(doc)
		{
		}

		public XmlLoader( System.Xml.XmlDocument doc, bool loadVersion )
			: base(doc, loadVersion)
		{
		}

		public class Nodes
		{
			private readonly XmlLoader _loader;
			/// <summary>
			/// Matches are captured once, when the Nodes object is built, so later edits to the
			/// document do not change this list.
			/// </summary>
			private readonly System.Collections.Generic.List< System.Xml.XmlNode > _nodes = new System.Collections.Generic.List< System.Xml.XmlNode >();
			private int _index = -1;

			public Nodes( XmlLoader loader, string name )
			{
				_loader = loader;
				PopulateNodes( name );
			}

			public Nodes( XmlLoader loader, System.Collections.Generic.IEnumerable< string > names )
			{
				_loader = loader;
				PopulateNodes( names );
			}

			private void PopulateNodes( System.Collections.Generic.IEnumerable< string > names )
			{
				foreach( System.Xml.XmlNode node in _loader.stack.Peek().ChildNodes ) {
					foreach( string name in names ) {
						// Only direct children are checked, matched case-sensitively and kept in
						// document order; the break stops a node from being added twice when names
						// repeat.
						if( string.Compare( node.Name, name, false ) == 0 ) {
							_nodes.Add( node );
							break;
						}
					}
				}
			}

			private void PopulateNodes( string name )
			{
				// The name is an XPath expression evaluated against the current element, so it can
				// reach below direct children.
				System.Xml.XmlNodeList nodes = _loader.stack.Peek().SelectNodes( name );
				if( nodes != null && nodes.Count > 0 ) {
					foreach( System.Xml.XmlNode node in nodes ) {
						_nodes.Add( node );
					}
				}
			}

			public bool SelectNextNode()
			{
				// Each successful call pushes the next match without popping the one before, so
				// the caller must balance the stack between calls. With two matches the calls
				// return true, true, then false.
				if( _nodes.Count <= ( _index = _index + 1 ) ) {
					return false;
				}
				_loader.stack.Push( _nodes[ _index ] );
				return true;
			}

			public int Count
			{
				get { return _nodes.Count; }
			}
		}

		public string NodeInnerXml
		{
			get { return stack.Peek().InnerXml; }
		}

		public string NodeOuterXml
		{
			get { return stack.Peek().OuterXml; }
		}

		public string Xml
		{
			get { return document.InnerXml; }
		}

		public Nodes FindElements( string name )
		{
			return new Nodes( this, name );
		}

		public Nodes FindElements( string[] names )
		{
			return new Nodes( this, names );
		}

		public bool InsertElement( string newName )
		{
			return InsertElement( newName, -1, null );
		}

		public bool InsertElement( string newName, MoveAsChildDelegate moveAsChild )
		{
			return InsertElement( newName, -1, moveAsChild );
		}

		public bool InsertElement( string newName, int position, MoveAsChildDelegate moveAsChild )
		{
			if( string.IsNullOrEmpty( newName ) ) {
				return false;
			}
			// Matches are gathered first because appending a node to the new element takes it out
			// of ChildNodes, which would upset a loop running over them.
			System.Collections.Generic.List< System.Xml.XmlNode > moveList = new System.Collections.Generic.List< System.Xml.XmlNode >();
			foreach( System.Xml.XmlNode node in stack.Peek().ChildNodes ) {
				if( ( moveAsChild != null ) && moveAsChild( node.Name ) ) {
					moveList.Add( node );
				}
			}
			System.Xml.XmlElement element = document.CreateElement( newName );
			foreach( System.Xml.XmlNode node in moveList ) {
				element.AppendChild( node );
			}
			if( position == -1 ) {
				stack.Push( stack.Peek().AppendChild( element ) );
			} else {
				// The position counts the children that remain after the moved ones have left; in
				// both branches the new element becomes current.
				stack.Push( stack.Peek().InsertBefore( element, stack.Peek().ChildNodes[position] ) );
			}
			return true;
		}

		public bool RenameElement( string newName )
		{
			System.Xml.XmlElement newElement = document.CreateElement( newName );
			System.Xml.XmlAttributeCollection attributes = stack.Peek().Attributes;

			// AppendChild takes the child out of the old element, so moving FirstChild repeatedly
			// carries all children over in order.
			while( stack.Peek().HasChildNodes ) {
				newElement.AppendChild( stack.Peek().FirstChild );
			}

			while( attributes.Count > 0 ) {
				newElement.Attributes.Append( attributes[ 0 ] );
			}

			System.Xml.XmlNode parent = stack.Peek().ParentNode;
			// A DOM element cannot be renamed, so the copy takes the old element's place, the old
			// one is removed and popped, and the result of SelectElement(newName) is returned.
			parent.InsertBefore( newElement, stack.Peek() );
			parent.RemoveChild( stack.Peek() );
			stack.Pop();
			return SelectElement( newName );
		}

		public void MoveElementUnderNewElement( string newName )
		{
			System.Xml.XmlElement element = document.CreateElement( newName );
			stack.Peek().ParentNode.InsertAfter( element, stack.Peek() );
			// Clone is deep; after the original is removed, the new wrapper, not the copy, is the
			// current element.
			element.AppendChild( stack.Peek().Clone() );
			stack.Peek().ParentNode.RemoveChild( stack.Peek() );
			stack.Pop();
			stack.Push( element );
		}

		public void MoveElement( string targetElementPath )
		{
			// The path is evaluated from the document root. When it matches nothing, neither the
			// document nor the stack changes; otherwise the target, not the moved copy, becomes
			// current.
			System.Xml.XmlNode node = document.SelectSingleNode( targetElementPath );
			if( node != null ) {
				node.AppendChild( stack.Peek().Clone() );
				stack.Peek().ParentNode.RemoveChild( stack.Peek() );
				stack.Pop();
				stack.Push( node );
			}
		}

		public void RemoveElement()
		{
			// A node with no parent is left in place and stays current.
			if( stack.Peek().ParentNode != null ) {
				stack.Peek().ParentNode.RemoveChild( stack.Peek() );
				stack.Pop();
			}
		}

		public void RemoveElement( bool preserveContent )
		{
			if( !preserveContent ) {
				RemoveElement();
				return;
			}
			System.Collections.Generic.List< System.Xml.XmlNode > childNodes = new System.Collections.Generic.List< System.Xml.XmlNode >();
			// Children are listed before removal, then appended at the end of the node on top
			// after the pop. With <a><b><c/></b><y/></a>, b current and a below it, the result is
			// <a><y/><c/></a>.
			foreach( System.Xml.XmlNode node in stack.Peek().ChildNodes ) {
				childNodes.Add( node );
			}
			RemoveElement();
			foreach( System.Xml.XmlNode node in childNodes ) {
				stack.Peek().AppendChild( node );
			}
		}

		public bool WriteAttributeValue( string name, string value )
		{
			// A missing attribute is created first; the method always returns true.
			System.Xml.XmlAttribute attr = stack.Peek().Attributes[ name ];
			if( attr == null ) {
				attr = document.CreateAttribute( name );
				stack.Peek().Attributes.Append( attr );
			}
			attr.Value = value;
			return true;
		}

		public void WriteElementValue( string value )
		{
			// InnerText replaces all children with one escaped text node, whereas WriteElementXml
			// parses the value as markup.
			stack.Peek().InnerText = value;
		}

		public void WriteElementXml( string value )
		{
			stack.Peek().InnerXml = value;
		}
	}
}

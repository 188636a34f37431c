/*
 * Holds one node of a document tree read from XML. LoadFromXml rejects any node whose type is not
 * Element, then sorts each direct child into one of three maps keyed by tag name: scalar values,
 * nested elements and arrays. Nested elements are loaded recursively with this node as their
 * parent. Lookups by name return the Empty member of the matching type when the name is absent,
 * not a stored entry.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using AlnoLix.Xml;

namespace Torvodex.onVision.WebServices.Application.Classes.Document
{
    internal class Element
    {
        /// <summary>
        /// Shared sentinel that GetElement returns for a missing name. Its maps are empty, so every
        /// lookup on it also misses, and it has neither an XML node nor a parent.
        /// </summary>
        private static Element _empty = new Element(true);
        private XmlElement _innerXmlElement = null;
        private Dictionary<string, Element> _elements = null;
        private Dictionary<string, ElementValue> _values = null;
        private Dictionary<string, Array> _arrays = null;
        private bool _isEmpty;
        private Element _parent;

        internal static Element Empty
        {
            get
            {
                return _empty;
            }
        }

        public bool IsEmpty
        {
            get
            {
                return _isEmpty;
            }
        }

        internal Element Parent
        {
            get
            {
                return _parent;
            }
        }

        /// <summary>
        /// True for any node without a parent, which means the root of a loaded tree and also the
        /// Empty sentinel.
        /// </summary>
        internal bool IsParent
        {
            get
            {
                return _parent == null;
            }
        }

        internal String Name
        {
            get
            {
                return _innerXmlElement.Name;
            }
        }
        
        /// <summary>
        /// The maps are created here so lookups work even on a node that was never loaded.
        /// </summary>
        private Element(bool isEmpty)
        {
            _isEmpty = isEmpty;
            _elements = new Dictionary<string, Element>();
            _values = new Dictionary<string, ElementValue>();
            _arrays = new Dictionary<string, Array>();
            
        }

        /// <summary>
        /// Every node built here is non-empty, even before LoadFromXml gives it an XML node.
        /// Passing null makes the node a root.
        /// </summary>
        internal Element(Element parent)
            :
            this(false)
        {
            _parent = parent;
        }

        internal void LoadFromXml(XmlElement xmlElement)
        {
            _innerXmlElement = xmlElement; 

            ElementValueType valueType = ElementHelpers.GetValueType(_innerXmlElement);

            if (valueType != ElementValueType.Element)
                throw new DocumentException("Invalid XmlElement type");

            foreach (XmlElement childXmlElement in _innerXmlElement.ChildNodes)
            {
                ElementValueType childValueType = ElementHelpers.GetValueType(childXmlElement);

                switch (childValueType)
                {
                    case ElementValueType.Null:
                    case ElementValueType.Boolean:
                    case ElementValueType.Int:
                    case ElementValueType.Long:
                    case ElementValueType.Double:
                    case ElementValueType.String:
                        // Keys are tag names. A second sibling with the same name in the same map
                        // makes Dictionary.Add throw ArgumentException, which ends the load.
                        _values.Add(childXmlElement.Name, ElementValue.createFromXml(childXmlElement));
                        break;

                    case ElementValueType.Element:
                        {
                            Element childElement = new Element(this);
                            childElement.LoadFromXml(childXmlElement);
                            _elements.Add(childXmlElement.Name, childElement);
                            break;
                        }
                    case ElementValueType.Array:
                        {
                            Array array = new Array( this );
                            array.LoadFromXml(childXmlElement);
                            _arrays.Add(childXmlElement.Name, array);
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Matching is by exact, case-sensitive tag name, and only within the requested category: a
        /// name stored as an element is not found by GetValue.
        /// </summary>
        internal ElementValue GetValue(string name)
        {
            if (_values.ContainsKey(name) == false)
                return ElementValue.Empty;

            return _values[name];
        }

        internal Element GetElement( string name )
        {
            if (_elements.ContainsKey(name) == false)
                return Empty;

            return _elements[name];
        }
        internal Array GetArray( string name )
        {
            if (_arrays.ContainsKey(name) == false)
                return Array.Empty;

            return _arrays[name];
        }
    }
}

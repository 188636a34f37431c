using System;
using System.Xml;
using LansaRio.Common.Util.Timing;

namespace LansaRio.Common.Util
{
	/// <summary>
	/// Summary description for XmlUtil.
	/// </summary>
	public class XmlUtil
	{
		// ----------------------------------------------------------------------------
		// Constants
		// ----------------------------------------------------------------------------
		public const string XSI_NAMESPACE_URL = "http://www.w3.org/2001/XMLSchema-instance";

		/// <summary>
		/// Used as an attribute name to declare the xsi prefix, not as a type attribute.
		/// </summary>
		public const string XSI_TYPE_ATTR_NAME    = "xmlns:xsi"; 
		public const string TYPE_ATTR_NAME        = "type"; 


		// ----------------------------------------------------------------------------
		// Operations
		// ----------------------------------------------------------------------------
		#region GetAttributeValue
		public static string GetAttributeValue(XmlElement element, string attrName)
		{
			return element.GetAttribute(attrName);
		}
		#endregion

		#region SetAttributeValue
		public static void SetAttributeValue(XmlElement element, string attrName, string attrValue)
		{
			element.SetAttribute(attrName, attrValue);
		}
		#endregion

		#region GetSubElementValue
		public static string GetSubElementValue(XmlElement element, string elementName)
		{			
			// Children that are text, comments or other non-element nodes are skipped.
			foreach(XmlNode node in element.ChildNodes)
			{
				XmlElement elem = node as XmlElement;
				// Matches local name only, ignoring namespace; the first match wins.
				if (elem != null && elem.LocalName.Equals(elementName))
				{
					return elem.InnerText;
				}
			}
			// Null means no such child; an existing empty child returns "".
			return null;				
		}
		#endregion		

		#region SetSubElementValue
		public static void SetSubElementValue(XmlElement element, string elementName, string value)
		{
			// Only an existing child is updated; when none matches, nothing is added.
			foreach(XmlNode node in element.ChildNodes)
			{
				XmlElement elem = node as XmlElement;
				if (elem != null && elem.LocalName.Equals(elementName))
				{
					elem.InnerText = value;
					break;
				}
			}
		}
		#endregion

		#region toElement
		public static XmlElement toElement(string str, XmlDocument ownerDocument)
		{		
			Timing.Timing.StartTiming("toElement");
			XmlElement result = null;
			try
			{
				if ( str != null )
				{
					XmlDocument doc = new XmlDocument();
					// No resolver, so external entities and DTDs referenced by the string are not
					// fetched.
					doc.XmlResolver = null;
					doc.LoadXml( str );

					XmlElement docElement = doc.DocumentElement;
			
					// Importing copies the parsed tree deeply into ownerDocument so it can be
					// appended there; without an owner the element stays in its own fresh
					// document.
					if (ownerDocument != null)
					{
						Timing.Timing.StartTiming("ImportNode");
						try
						{
							result = (XmlElement) ownerDocument.ImportNode( docElement, true );
						}
						finally
						{
							Timing.Timing.StopTiming("ImportNode");
						}
					}
					else
					{
						result = docElement;
					}
				}
			}
			finally
			{
				Timing.Timing.StopTiming("toElement");
			}
			// Null when str is null; invalid XML throws from LoadXml after the timer is stopped.
			return result;
		}
		#endregion

		#region XmlUti()
		private XmlUtil() {}
		#endregion

		#region SetXsiType
		public static void SetXsiType( XmlElement parentElement, string type )
		{
			parentElement.SetAttribute( XSI_TYPE_ATTR_NAME, XSI_NAMESPACE_URL ); 
			// Writes a type attribute in the xsi namespace, read back by
			// InvalidElementTypeException.
			parentElement.SetAttribute( TYPE_ATTR_NAME, XSI_NAMESPACE_URL, type ); 
		}
		#endregion
	}

	/// <summary>
	/// An exception thrown if the Xml elements type is different from the required one
	/// </summary>
	public class InvalidElementTypeException : ArgumentException
	{
		/// <summary>
		/// Checks that type of element is type equals to its local name or contained within xsi:type attribute
		/// </summary>
		/// <param name="element">Element to check type of</param>
		/// <param name="xsiType">Type to compare the elements type with</param>
		public static void Check( XmlElement element, string xsiType )
		{
			// A null xsiType throws NullReferenceException here, not this exception.
			if (!xsiType.Equals( GetXsiType( element )))
			{
				throw new InvalidElementTypeException(xsiType, GetXsiType( element ));
			}
		}
		/// <summary>
		/// Checks that type of element is a type equals to one of its local name or contained within xsi:type attribute
		/// </summary>
		/// <param name="element">Element to check type of</param>
		/// <param name="xsiTypes">A set of types to compare the elements type with</param>
		public static void Check( XmlElement element, string[] xsiTypes )
		{
			// An exact, case-sensitive match against any listed type.
			if (Array.IndexOf( xsiTypes, GetXsiType( element )) == -1)
			{
				throw new InvalidElementTypeException(xsiTypes, GetXsiType( element ));
			}
		}
		/// <summary>
		/// Creates exception object.
		/// Exception's type is 'element', since element is primary property of the checked object.
		/// </summary>
		/// <param name="xsiType">required type of the element</param>
		/// <param name="elementType">type of the element</param>
		public InvalidElementTypeException(string xsiType, string elementType)
			: base("XmlElement " + elementType + " is not of type '" + xsiType + "'", "element")
		{}
		/// <summary>
		/// Creates exception object.
		/// Exception's type is 'element', since element is primary property of the checked object.
		/// </summary>
		/// <param name="xsiTypes">required types of the element</param>
		/// <param name="elementType">type of the element</param>
		public InvalidElementTypeException(string[] xsiTypes, string elementType)
			: base("XmlElement " + elementType + " is not of type '" + (xsiTypes != null ? string.Join(", ", xsiTypes) : null) + "'", "element")
		{}
		/// <summary>
		/// Returns type of element. If the element contains xsi:type attribute, type is read from that attribute, 
		/// otherwise its local name is taken.
		/// </summary>
		/// <param name="element">Element to read type of</param>
		/// <returns>Type of passed element</returns>
		private static string GetXsiType( XmlElement element )
		{
			string result;
			// Found only when the attribute's qualified name uses the prefix "xsi"; any other
			// prefix bound to the namespace falls to the lookup below.
			XmlAttribute attr = element.Attributes["xsi:type"];
			if (attr != null)
			{
				result = attr.Value;
			}
			else
			{
				// GetAttribute returns "" rather than null when absent, so the length test is what
				// falls back to the local name.
				result = element.GetAttribute("type", "http://www.w3.org/2001/XMLSchema-instance");
				if (result == null || result.Length == 0)
					result = element.LocalName;
			}

			return result;
		}
	}

		/// <summary>
	/// An exception thrown if the Xml element's local name is different from the required one
	/// </summary>
	public class InvalidElementLocalNameException : ArgumentException
	{
		/// <summary>
		/// Checks that local name of element equals to expected one
		/// </summary>
		/// <param name="elementToAdd">Element to check local name of</param>
		/// <param name="expectedLocalName">Expected value of element's local name</param>
		public static void Check( XmlElement elementToAdd, string expectedLocalName )
		{
			// Compares local names only; the namespace is ignored.
			if (!elementToAdd.LocalName.Equals( expectedLocalName ))
			{
				throw new ArgumentException("'"+elementToAdd.LocalName+"' should be '"+expectedLocalName+"'");
			}		
		}

		/// <summary>
		/// Crates exception with details of local names of element and its required local name
		/// </summary>
		/// <param name="element">Element which has invalid local name</param>
		/// <param name="expectedLocalName">Element's required local name</param>
		public InvalidElementLocalNameException(XmlElement element, string expectedLocalName)
			: base("'" + element.LocalName + "' should be '" + expectedLocalName + "'")
		{				
		}
	}
}

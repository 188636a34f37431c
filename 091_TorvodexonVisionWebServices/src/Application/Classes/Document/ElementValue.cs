/*
 * Holds the simple values and arrays of an engine result document: an ElementValue keeps an
 * element's type and inner text and parses the text only when read, with the invariant culture,
 * and an Array turns each child element into an Element.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;

namespace Torvodex.onVision.WebServices.Application.Classes.Document
{
	/// <summary>
	/// The type of an element of an engine result document (attribute "type": 0 null … 7 array).
	/// </summary>
	internal enum ElementValueType
	{
		/// <summary>
		/// Members take the implicit values 0 to 7 in declared order.
		/// </summary>
		Null,
		Boolean,
		Int,
		Long,
		Double,
		String,
		Element,
		Array
	}

	/// <summary>
	/// A simple value of an engine result document; a missing value reads as the shared Empty value.
	/// </summary>
	internal class ElementValue
	{
		private static readonly ElementValue _empty = new ElementValue(ElementValueType.Null, string.Empty);
		private readonly ElementValueType _type;
		private readonly string _text;

		private ElementValue(ElementValueType type, string text)
		{
			_type = type;
			// Null text becomes empty, so the readers can test Length without a null check.
			_text = text ?? string.Empty;
		}

		internal static ElementValue Empty
		{
			get { return _empty; }
		}

		internal ElementValueType Type
		{
			get { return _type; }
		}

		internal static ElementValue createFromXml(XmlElement xmlElement)
		{
			return new ElementValue(ElementHelpers.GetValueType(xmlElement), xmlElement.InnerText);
		}

		internal bool GetBoolean()
		{
			// Empty text or the Null type reads as false; "true" and "false" parse by name, other
			// text as an integer where nonzero is true, e.g. "2" gives true and "0" false.
			if (_type == ElementValueType.Null || _text.Length == 0)
				return false;
			bool result;
			if (bool.TryParse(_text, out result))
				return result;
			return Convert.ToInt64(_text, CultureInfo.InvariantCulture) != 0;
		}

		internal int GetInt()
		{
			// The numeric getters ignore the type: empty text gives 0, and text that does not
			// parse makes the call throw.
			return _text.Length == 0 ? 0 : int.Parse(_text, CultureInfo.InvariantCulture);
		}

		internal long GetLong()
		{
			return _text.Length == 0 ? 0L : long.Parse(_text, CultureInfo.InvariantCulture);
		}

		internal double GetDouble()
		{
			return _text.Length == 0 ? 0d : double.Parse(_text, CultureInfo.InvariantCulture);
		}

		internal string GetString()
		{
			return _text;
		}
	}

	/// <summary>
	/// An array of an engine result document: its items are elements.
	/// </summary>
	internal class Array
	{
		private static readonly Array _empty = new Array(null);
		private readonly List<Element> _items = new List<Element>();
		private readonly Element _parent;

		internal Array(Element parent)
		{
			_parent = parent;
		}

		internal static Array Empty
		{
			get { return _empty; }
		}

		internal int Count
		{
			get { return _items.Count; }
		}

		internal Element this[int index]
		{
			get { return _items[index]; }
		}

		internal void LoadFromXml(XmlElement xmlElement)
		{
			// Text, comment and other non-element child nodes are skipped.
			foreach (XmlNode node in xmlElement.ChildNodes)
			{
				var item = node as XmlElement;
				if (item == null)
					continue;
				// Each item gets the array's parent, not the array, as its parent element.
				var element = new Element(_parent);
				element.LoadFromXml(item);
				_items.Add(element);
			}
		}
	}
}

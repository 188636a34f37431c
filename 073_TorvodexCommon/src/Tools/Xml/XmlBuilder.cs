/*
 * Builds an XmlDocument through a stack of open elements, with the root at the bottom.
 * BeginElement pushes a child of the top element and EndElement pops it. AddElement and
 * AddAttribute write to whatever is on top. Values become text through ToText, which first
 * consults converters registered for all instances.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;

namespace Torvodex.Common.Tools.Xml
{
	public delegate void SetValue<T>(T value);

	public delegate bool MoveAsChildDelegate(string name);

	/// <summary>
	/// Builds an XML document element by element. The root element carries the format version as
	/// its "Version" attribute.
	/// </summary>
	public class XmlBuilder
	{
		/// <summary>
		/// Shared by every builder and subclass and guarded by a lock. It is keyed by exact runtime
		/// type.
		/// </summary>
		private static readonly Dictionary<Type, Func<object, string>> _converters = new Dictionary<Type, Func<object, string>>();

		protected readonly XmlDocument document = new XmlDocument();
		protected readonly Stack<XmlNode> stack = new Stack<XmlNode>();

		public XmlBuilder(string rootElement)
		{
			stack.Push(document.AppendChild(document.CreateElement(rootElement)));
		}

		public XmlBuilder(string rootElement, int version)
			: this(rootElement)
		{
			// This runs while only the root is on the stack, so the attribute lands on the root.
			AddAttribute<int>("Version", version);
		}

		protected static void RegisterConverter(Type type, Func<object, string> converter)
		{
			lock (_converters)
				_converters[type] = converter;
		}

		public void BeginElement(string name)
		{
			stack.Push(stack.Peek().AppendChild(document.CreateElement(name)));
		}

		/// <summary>Begins an element that holds the value as its text; EndElement closes it.</summary>
		public void BeginElement<T>(string name, T value)
		{
			BeginElement(name);
			// A null value still opens the element, empty, so the matching EndElement is still
			// needed.
			if (value != null) stack.Peek().InnerText = ToText(value);
		}

		public void EndElement()
		{
			// Popping the root as well leaves an empty stack. After that, Peek in any add or begin
			// call throws InvalidOperationException.
			stack.Pop();
		}

		/// <summary>
		/// Adds a child element holding the value; a null value writes no element.
		/// </summary>
		public void AddElement<T>(string name, T value)
		{
			if (value == null) return;
			XmlElement element = document.CreateElement(name);
			element.InnerText = ToText(value);
			stack.Peek().AppendChild(element);
		}

		public void AddAttribute<T>(string name, T value)
		{
			if (value == null) return;
			XmlAttribute attribute = document.CreateAttribute(name);
			attribute.Value = ToText(value);
			stack.Peek().Attributes.Append(attribute);
		}

		public string Result
		{
			// Returns the whole document, whether or not elements are still open.
			get { return document.OuterXml; }
		}

		public override string ToString()
		{
			return Result;
		}

		internal static string ToText(object value)
		{
			Func<object, string> converter;
			// The lookup uses the exact type, so a converter registered for a base type does not
			// apply to derived values.
			lock (_converters)
				_converters.TryGetValue(value.GetType(), out converter);
			if (converter != null) return converter(value);
			if (value is bool) return XmlConvert.ToString((bool)value);
			if (value is DateTime) return XmlConvert.ToString((DateTime)value, XmlDateTimeSerializationMode.RoundtripKind);
			if (value is Enum) return value.ToString();
			// Uses the invariant culture, so 1.5 gives "1.5" on every machine. A bool gives "true"
			// or "false", and a DateTime keeps its kind, so a UTC value ends in "Z".
			return Convert.ToString(value, CultureInfo.InvariantCulture);
		}
	}
}

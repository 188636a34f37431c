/*
 * Reads typed values back out of an XML document by walking a stack of selected nodes whose bottom
 * is the root element. SelectElement and the ForEachChildElement overloads push a child,
 * UnselectElement and the loop's cleanup pop it, and every read looks at the node on top. Each
 * read turns text into a value through TryConvert and FromText, which report failure as false plus
 * the type's default instead of throwing. Derived classes can add text converters for their own
 * types to a table shared by all loaders.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml;

namespace Torvodex.Common.Tools.Xml
{
	/// <summary>
	/// Reads an XML document written by <see cref="XmlBuilder"/>. A stack holds the current element:
	/// SelectElement moves into a child, UnselectElement goes back.
	/// </summary>
	public class XmlLoader
	{
		/// <summary>
		/// Shared by every loader in the process and guarded by a lock; a later registration for
		/// the same type replaces the earlier one.
		/// </summary>
		private static readonly Dictionary<Type, Func<string, object>> _converters = new Dictionary<Type, Func<string, object>>();

		protected readonly XmlDocument document;
		/// <summary>
		/// The constructor pushes the root element, and UnselectElement stops at it, so Peek has a
		/// node to look at.
		/// </summary>
		protected readonly Stack<XmlNode> stack = new Stack<XmlNode>();

		public XmlLoader(string xml)
			: this(xml, true)
		{
		}

		public XmlLoader(string xml, bool loadVersion)
			: this(Parse(xml), loadVersion)
		{
		}

		public XmlLoader(XmlDocument doc)
			: this(doc, true)
		{
		}

		public XmlLoader(XmlDocument doc, bool loadVersion)
		{
			document = doc;
			stack.Push(document.DocumentElement);
			// With a missing or non-integer Version attribute, CustomVersion stays 0.
			if (loadVersion)
			{
				int version;
				if (ReadAttribute("Version", out version))
					CustomVersion = version;
			}
		}

		private static XmlDocument Parse(string xml)
		{
			var doc = new XmlDocument();
			doc.LoadXml(xml);
			return doc;
		}

		protected static void RegisterConverter(Type type, Func<string, object> converter)
		{
			lock (_converters)
				_converters[type] = converter;
		}

		/// <summary>The version of the format, from the root element's "Version" attribute.</summary>
		public int CustomVersion { get; private set; }

		public string NodeName
		{
			get { return stack.Peek().Name; }
		}

		/// <summary>Number of child elements of the current element.</summary>
		public int NodesCount
		{
			// Only element children count; text, comment and whitespace nodes are skipped.
			get { return stack.Peek().ChildNodes.OfType<XmlElement>().Count(); }
		}

		public bool SelectElement(string name)
		{
			XmlNode node = Child(name);
			// On a miss the stack is left unchanged, so no UnselectElement is needed.
			if (node == null) return false;
			stack.Push(node);
			return true;
		}

		public void UnselectElement()
		{
			// At the root this does nothing, which keeps the stack from emptying.
			if (stack.Count > 1) stack.Pop();
		}

		/// <summary>Calls action for each child element, with that child selected, until it returns false.</summary>
		public void ForEachChildElement(Func<bool> action)
		{
			// ToList takes a snapshot of the children before the action runs. The finally pops
			// just the top node, so the action must undo any selection it makes itself.
			foreach (XmlElement child in stack.Peek().ChildNodes.OfType<XmlElement>().ToList())
			{
				stack.Push(child);
				try
				{
					// Returning false stops the loop; the finally still pops the current child
					// first.
					if (!action())
					{
						return;
					}
				}
				finally
				{
					stack.Pop();
				}
			}
		}

		/// <summary>Calls action once for each child element, with that child selected.</summary>
		public void ForEachChildElement(Action action)
		{
			foreach (XmlElement child in stack.Peek().ChildNodes.OfType<XmlElement>().ToList())
			{
				stack.Push(child);
				try
				{
					action();
				}
				finally
				{
					stack.Pop();
				}
			}
		}

		public bool ReadElement<T>(out T value)
		{
			// InnerText joins the text of all descendants of the current node.
			return TryConvert(stack.Peek().InnerText, out value);
		}

		public bool ReadElement<T>(string name, out T value)
		{
			XmlNode node = Child(name);
			if (node == null)
			{
				value = default(T);
				return false;
			}
			return TryConvert(node.InnerText, out value);
		}

		public bool ReadElement<T>(string name, SetValue<T> setValue)
		{
			T value;
			// setValue runs only on success, so the caller's variable keeps its earlier value when
			// the element is absent or unreadable.
			if (!ReadElement(name, out value)) return false;
			setValue(value);
			return true;
		}

		public bool ReadAttribute<T>(string name, out T value)
		{
			// Attributes is null for nodes that are not elements, which reads as a missing
			// attribute.
			XmlAttribute attribute = stack.Peek().Attributes != null ? stack.Peek().Attributes[name] : null;
			if (attribute == null)
			{
				value = default(T);
				return false;
			}
			return TryConvert(attribute.Value, out value);
		}

		public bool ReadAttribute<T>(string name, SetValue<T> setValue)
		{
			T value;
			if (!ReadAttribute(name, out value)) return false;
			setValue(value);
			return true;
		}

		private XmlNode Child(string name)
		{
			// Only the first direct child element with that exact, case-sensitive name is found.
			return stack.Peek().ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.Name == name);
		}

		private static bool TryConvert<T>(string text, out T value)
		{
			try
			{
				value = (T)FromText(text, typeof(T));
				return true;
			}
			catch (Exception)
			{
				value = default(T);
				return false;
			}
		}

		private static object FromText(string text, Type type)
		{
			Func<string, object> converter;
			lock (_converters)
				_converters.TryGetValue(type, out converter);
			// A registered converter wins over the built-in cases, even for string.
			if (converter != null) return converter(text);
			if (type == typeof(string)) return text;
			if (type.IsEnum) return Enum.Parse(type, text, true);
			if (type == typeof(Guid)) return new Guid(text);
			// Lowercasing lets "True" pass, since XmlConvert.ToBoolean accepts only lowercase true
			// and false, or 1 and 0.
			if (type == typeof(bool)) return XmlConvert.ToBoolean(text.ToLowerInvariant());
			// RoundtripKind keeps the UTC, local or unspecified kind that the text carries.
			if (type == typeof(DateTime)) return XmlConvert.ToDateTime(text, XmlDateTimeSerializationMode.RoundtripKind);
			if (type == typeof(TimeSpan)) return TimeSpan.Parse(text, CultureInfo.InvariantCulture);
			// Other types use the invariant culture, so "7" becomes int 7, while "many" throws and
			// the caller gets false.
			return Convert.ChangeType(text, type, CultureInfo.InvariantCulture);
		}
	}
}

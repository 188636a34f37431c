/*
 * Reads the localized display name and description of a permission setting, either from the
 * setting's XML definition or from its plain Name and Description fields. The XML overloads parse
 * a document whose root is "Permission", take the first direct child named DisplayName or
 * Description, and pass it to GetValue. GetValue picks the child element named after a culture,
 * trying the requested culture, then its parent culture, then "en". Any parse or lookup error
 * inside the try blocks is swallowed and gives null.
 */
using System;
using System.Xml;
using System.Threading;
using System.Globalization;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Klass som hanterar utläsning av information i Permission objekten XML definition.
	/// </summary>
	internal class PermissionXML
	{
		/// <summary>
		/// The private constructor prevents instances, since all members are static.
		/// </summary>
		private PermissionXML()
		{
		}

		public static string Name(Setting obj, string culture){
			string name = string.Empty;
			// A null setting yields an empty string, while the XML overloads return null when
			// nothing matches.
			if(obj != null) 
			{
				// If an XML definition exists, it is used even when it has no DisplayName, so the
				// result is null rather than obj.Name.
				if(!string.IsNullOrEmpty(obj.XMLDefinition))
				{
					name = Name(obj.XMLDefinition, culture);
				}
				else
				{
					name = obj.Name;
				}
			}
			return name;
		}

		/// <summary>
		/// Hämtar namnet på Permission objektet via XML definitionen.
		/// </summary>
		/// <param name="XML"></param>
		/// <param name="culture"></param>
		/// <returns></returns>
		public static string Name(string XML, string culture)
		{
			string name = null;
			if (XML != null)
			{
				try
				{
					XmlDocument doc = new XmlDocument();
					// Without a resolver, LoadXml does not fetch external resources such as DTDs.
					doc.XmlResolver = null;
					doc.LoadXml(XML);
					if (doc != null && doc.DocumentElement.Name == "Permission") 
					{	
						for(int i = 0; i < doc.DocumentElement.ChildNodes.Count; i++) 
						{
							if(doc.DocumentElement.ChildNodes[i].Name == "DisplayName")
							{
								name = GetValue(doc.DocumentElement.ChildNodes[i], culture);
								break;
							}
						}
					}
				}
				catch
				{
				}
			}

			return name;
		}

		public static string Description(Setting obj, string culture){
			string name = string.Empty;
			if(obj != null) 
			{
				if(!string.IsNullOrEmpty(obj.XMLDefinition))
				{
					name = Description(obj.XMLDefinition, culture);
				}
				else
				{
					name = obj.Description;
				}
			}
			return name;
		}
		
		/// <summary>
		/// Hämtar beskrivningen på Permission objektet via XML definitionen.
		/// </summary>
		/// <param name="XML"></param>
		/// <param name="culture"></param>
		/// <returns></returns>
		public static string Description(string XML, string culture)
		{
			string description = null;
			if (XML != null) 
			{
				try
				{
					XmlDocument doc = new XmlDocument();
					doc.XmlResolver = null;
					doc.LoadXml(XML);
					if (doc != null && doc.DocumentElement.Name == "Permission") 
					{
						for(int i = 0; i < doc.DocumentElement.ChildNodes.Count; i++) 
						{
							if(doc.DocumentElement.ChildNodes[i].Name == "Description")
							{
								description = GetValue(doc.DocumentElement.ChildNodes[i], culture);
								break;
							}
						}
					}
				}
				catch
				{
				}
			}

			return description;
		}


		/// <summary>
		/// Hämtar ett värde för kulturen culture ur noden node.
		/// </summary>
		/// <param name="node"></param>
		/// <param name="culture"></param>
		/// <returns></returns>
		private static string GetValue(XmlNode node, string culture)
		{
			string val = null;
			string cul = culture;
			if(cul == null)
			{
				// A null or empty culture falls back to the current UI culture name, for example
				// "sv-SE".
				cul = Thread.CurrentThread.CurrentUICulture.Name;
			}
			else if(cul.Length == 0)
			{
				cul = Thread.CurrentThread.CurrentUICulture.Name;
			}
			XmlNode n = node.SelectSingleNode(cul);
			if(n == null) 
			{
				try
				{
					// If there is no "sv-SE" child, the parent culture "sv" is tried next. Errors
					// from creating the culture are ignored.
					CultureInfo p = CultureInfo.CreateSpecificCulture(cul);
					if(p != null)
					{
						n = node.SelectSingleNode(p.Parent.Name);
					}
				}
				catch(Exception)
				{
				}
			}
			if(n == null) 
			{
				// The last fallback is the English child.
				n = node.SelectSingleNode("en");
			}
			if(n != null)
			{
				val = n.InnerText;
			}
			return val;
		}
	}
}

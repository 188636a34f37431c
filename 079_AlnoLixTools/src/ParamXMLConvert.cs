using System;
using System.Linq;
using System.Text;
using System.Xml;

namespace AlnoLix.Tools
{
	/// <summary>
	/// Reads the DBErr messages that repository database procedures raise:
	/// &lt;DBErr num="n" text="..."&gt;&lt;Param name="User" val="..."/&gt;...&lt;/DBErr&gt;, found
	/// alone or inside a dwDBErr document.
	/// </summary>
	public class ParamXMLConvert
	{
		public int GetDBErrNumber(string xml)
		{
			return Convert.ToInt32(GetDBErr(xml).GetAttribute("num"));
		}

		public string GetDBFunctionParameter(string xml, string name)
		{
			XmlElement param = GetDBErr(xml).GetElementsByTagName("Param").OfType<XmlElement>()
				.FirstOrDefault(p => p.GetAttribute("name") == name);
			return param != null ? param.GetAttribute("val") : string.Empty;
		}

		/// <summary>
		/// A readable text for a DBErr message, or null when it can't be read.
		/// </summary>
		public string ConvertDBErr(string xml)
		{
			try
			{
				XmlElement dbErr = GetDBErr(xml);
				var text = new StringBuilder();
				text.AppendFormat("Error {0}", dbErr.GetAttribute("num"));
				if (dbErr.HasAttribute("text"))
					text.Append(": ").Append(dbErr.GetAttribute("text"));
				foreach (XmlElement param in dbErr.GetElementsByTagName("Param"))
					text.AppendFormat(" ({0}: {1})", param.GetAttribute("name"), param.GetAttribute("val"));
				return text.ToString();
			}
			catch (Exception)
			{
				return null;
			}
		}

		private static XmlElement GetDBErr(string xml)
		{
			var doc = new XmlDocument();
			doc.LoadXml(xml);
			XmlElement dbErr = doc.DocumentElement.Name == "DBErr"
				? doc.DocumentElement
				: doc.GetElementsByTagName("DBErr").OfType<XmlElement>().FirstOrDefault();
			if (dbErr == null)
				throw new FormatException("No DBErr element.");
			return dbErr;
		}
	}
}

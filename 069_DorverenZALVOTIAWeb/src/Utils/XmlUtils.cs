using System;
using System.IO;
using System.Text;
using System.Xml.Serialization;

namespace Dorveren.ZALVOTIA.Web.Utils {

	/// <summary>
	/// The XML form in which the pages and the VB client exchange option objects.
	/// </summary>
	public static class XmlUtils {

		public static object ToObject(string xml, Type type) {
			using (StringReader reader = new StringReader(xml)) {
				return new XmlSerializer(type).Deserialize(reader);
			}
		}

		public static string ToXml(object value) {
			StringBuilder xml = new StringBuilder();
			using (StringWriter writer = new StringWriter(xml)) {
				new XmlSerializer(value.GetType()).Serialize(writer, value);
			}
			return xml.ToString();
		}
	}
}

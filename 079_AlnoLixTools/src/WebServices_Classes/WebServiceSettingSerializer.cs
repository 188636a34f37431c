using System.Xml.Serialization;

namespace AlnoLix.Tools.WebServices_Classes
{
	/// <summary>
	/// Reader and writer that the web service setting serializers hand to XmlSerializer; the
	/// derived serializers do the reading and writing themselves.
	/// </summary>
	internal class WebServiceSettingSerializer
	{
		internal class BaseReader : XmlSerializationReader
		{
			protected override void InitCallbacks()
			{
			}

			protected override void InitIDs()
			{
			}
		}

		internal class BaseWriter : XmlSerializationWriter
		{
			protected override void InitCallbacks()
			{
			}
		}
	}
}
